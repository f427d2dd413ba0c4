' Each nested class takes one window in its constructor and copies selected configuration data
' from it into public fields. That data is question groups, questions and their current backend
' answer names, named dimensions with their values, and product type or series id. A question is
' first looked up in the window's own named group. The parent window's FindQuestion is tried only
' for questions still unresolved, and the answer text is then copied from whichever question was
' found. Dimensions come from the window's FindDimension, and each value field keeps -1 when
' nothing is found. Every constructor stores the window before running its init steps, because
' each init step exits at once on a Nothing window and leaves the fields at their declared
' defaults.
Option Strict Off
Imports WeltaRia
Imports WeltaRia.CoreClasses
Imports WeltaRia.Utilities
Imports System.Text.RegularExpressions
Imports WeltaRia.Data.Library

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIE1071
        ''' <summary>
        ''' Resolves the "Security Bar Color" question and copies its current backend answer name.
        ''' The window's own "Color / Finish" group is tried first, and the parent window is
        ''' searched only when that lookup leaves the question unset.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' With no window there is nothing to search, so every field keeps the value it already
            ' had.
            If Me.oWindow Is Nothing Then Exit Sub
            ' The Is Nothing guard means a second call keeps the cached group and does not look it
            ' up again; only the answer copy at the end is refreshed.
            If Me.Group1_ColorFinish Is Nothing Then Me.Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                ' This sits inside the group check because the group lookup can leave the field
                ' Nothing, and Questions cannot be read from a missing group.
                If Me.Q2_ColorFinish_SecurityBarColor Is Nothing Then Me.Q2_ColorFinish_SecurityBarColor = Group1_ColorFinish.Questions("Security Bar Color")
            End If
            ' A window with no parent skips the fallback entirely, so a question missing from the
            ' window's own group then stays Nothing.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                ' tmpQG1 is passed only as FindQuestion's group slot and is discarded afterwards,
                ' so Group1_ColorFinish is not filled from a parent match.
                Dim tmpQG1 As QuestionGroup = Nothing
                ' This runs only when the local lookup failed, so a question in the window's own
                ' group always takes precedence over one found through the parent.
                If Me.Q2_ColorFinish_SecurityBarColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Security Bar Color", tmpQG1, Me.Q2_ColorFinish_SecurityBarColor)
            End If
            ' The answer is copied once, so QV2 stays Nothing when neither lookup found the
            ' question. A later change to the answer shows up only if InitQuestions1 runs again.
            If Me.Q2_ColorFinish_SecurityBarColor IsNot Nothing Then Me.QV2_ColorFinish_SecurityBarColorAnswer = Q2_ColorFinish_SecurityBarColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' oWindow must be assigned before InitQuestions1, because that method returns immediately
        ''' when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds a window's "Call Height" dimension and the value it had when the object was
    ''' constructed.
    ''' </summary>
    Private Class WindowInfo_WNAIE734
        Public oWindow As WeltaRia.AWindow
        Public D1_CallHeightFree As WeltaRia.Dimension
        ''' <summary>
        ''' -1 means no dimension was found, because it is replaced only when FindDimension yields
        ''' one. For example, a window without a "Call Height" dimension leaves D1_CallHeightFree
        ''' Nothing and this value at -1.
        ''' </summary>
        Public DV1_CallHeightValue As Single = -1
        <JitInPKCaching()>
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Exit Sub
            ' FindDimension is handed the field itself as the place for the match, and the next
            ' line tests that same field to see whether anything arrived.
            If Me.D1_CallHeightFree Is Nothing Then Me.oWindow.FindDimension("Call Height", Me.D1_CallHeightFree)
            ' The number is copied rather than read live, so later edits to the dimension are not
            ' reflected here.
            If Me.D1_CallHeightFree IsNot Nothing Then Me.DV1_CallHeightValue = Me.D1_CallHeightFree.Value
        End Sub
        ''' <summary>
        ''' The window is stored first because InitDimensions exits when oWindow is Nothing, which
        ''' would leave both fields at their defaults.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window's product type plus its call width and sidelite call width dimensions, each
    ''' with a copied value.
    ''' </summary>
    Private Class WindowInfo_WNAIE733
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts at 0 and stays 0 when the object is built with a Nothing window.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        Public D1_CallWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' -1 stays in place when no "Call Width" dimension is found.
        ''' </summary>
        Public DV1_CallWidthValue As Single = -1
        Public D2_SideliteCallWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' This value also keeps -1 independently when "Sidelite Call Width" is absent.
        ''' </summary>
        Public DV2_SideliteCallWidthValue As Single = -1
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' The product type is read once here and kept as a snapshot.
            Me.iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Exit Sub
            ' The two dimension lookups do not depend on each other. A missing "Call Width" does
            ' not stop the sidelite lookup, so a window with only a call width of 36 ends with DV1
            ' = 36 and DV2 = -1.
            If Me.D1_CallWidthFree Is Nothing Then Me.oWindow.FindDimension("Call Width", Me.D1_CallWidthFree)
            If Me.D1_CallWidthFree IsNot Nothing Then Me.DV1_CallWidthValue = Me.D1_CallWidthFree.Value
            ' Like the first lookup, this one is skipped when the field is already set, so
            ' repeated calls keep the first match.
            If Me.D2_SideliteCallWidthFree Is Nothing Then Me.oWindow.FindDimension("Sidelite Call Width", Me.D2_SideliteCallWidthFree)
            If Me.D2_SideliteCallWidthFree IsNot Nothing Then Me.DV2_SideliteCallWidthValue = Me.D2_SideliteCallWidthFree.Value
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields and InitDimensions write separate fields, so their relative order
            ' does not change the result; both only need oWindow set first.
            Me.InitOtherFields()
            Me.InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Collects the door glass family, sidelite glass family and direct set sidelite options
    ''' answers, with one init method per question group.
    ''' </summary>
    Private Class WindowInfo_WNAIE655
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Group5_UnitType As WeltaRia.QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As WeltaRia.Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String
        ''' <summary>
        ''' Resolves "Door Glass Family" from the window's "Door Panel" group, falls back to the
        ''' parent window, and copies the answer name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group1_DoorPanel Is Nothing Then Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Me.Group1_DoorPanel IsNot Nothing Then
                If Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then Me.Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            ' The parent search is reached even when the local group exists but lacks the
            ' question, because the test is on the question, not on the group.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQG1, Me.Q2_DoorPanel_DoorGlassFamily)
            End If
            If Me.Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Follows the same local-then-parent order for the "Sidelite Panel" group; a missing "Door
        ''' Panel" group has no effect on this lookup.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group3_SidelitePanel Is Nothing Then Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Me.Group3_SidelitePanel IsNot Nothing Then
                If Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then Me.Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpQG1, Me.Q4_SidelitePanel_SideliteGlassFamily)
            End If
            ' QV4 stays Nothing when no sidelite glass family question is found in the window or
            ' its parent.
            If Me.Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Resolves "Direct Set Sidelite Options" from the "Unit Type" group with the same parent
        ''' fallback.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group5_UnitType Is Nothing Then Me.Group5_UnitType = oWindow.QuestionGroups("Unit Type")
            If Me.Group5_UnitType IsNot Nothing Then
                If Me.Q6_UnitType_DirectSetSideliteOptions Is Nothing Then Me.Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q6_UnitType_DirectSetSideliteOptions Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", tmpQG1, Me.Q6_UnitType_DirectSetSideliteOptions)
            End If
            If Me.Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then Me.QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The three init methods touch disjoint fields, and each one exits on a Nothing window, so
        ''' every answer string then stays Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the product type and three answers from the "Hardware" group: hardware type, bore
    ''' requirements and semi active panel bore requirements.
    ''' </summary>
    Private Class WindowInfo_WNAIE220
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and each paired CF_ value starts False.
        ''' </summary>
        Public CFNotSet_AcI621Cac As Boolean = True
        Public CF_AcI621Cac As Boolean
        Public CFNotSet_A11I670C1 As Boolean = True
        Public CF_A11I670C1 As Boolean
        Public CFNotSet_A11I670C2 As Boolean = True
        Public CF_A11I670C2 As Boolean
        Public CFNotSet_A11I670C3 As Boolean = True
        Public CF_A11I670C3 As Boolean
        Public CFNotSet_A11I670C4 As Boolean = True
        Public CF_A11I670C4 As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_HardwareType As WeltaRia.Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        Public Q3_Hardware_BoreRequirements As WeltaRia.Question
        Public QV3_Hardware_BoreRequirementsAnswer As String
        Public Q4_Hardware_SemiActivePanelBoreRequirements As WeltaRia.Question
        Public QV4_Hardware_SemiActivePanelBoreRequirementsAnswer As String
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            ' A single group lookup serves all three questions below.
            If Me.Group1_Hardware Is Nothing Then Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            ' All three question reads share one guard, because none of them can be read while the
            ' group is Nothing.
            If Me.Group1_Hardware IsNot Nothing Then
                If Me.Q2_Hardware_HardwareType Is Nothing Then Me.Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
                If Me.Q3_Hardware_BoreRequirements Is Nothing Then Me.Q3_Hardware_BoreRequirements = Group1_Hardware.Questions("Bore Requirements")
                If Me.Q4_Hardware_SemiActivePanelBoreRequirements Is Nothing Then Me.Q4_Hardware_SemiActivePanelBoreRequirements = Group1_Hardware.Questions("Semi Active Panel Bore Requirements")
            End If
            ' Each question falls back to the parent on its own, so sources can mix. If the
            ' window's "Hardware" group has "Hardware Type" but not "Bore Requirements", Q2 comes
            ' from the window and Q3 from the parent.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                ' One tmpQG1 is reused for all three parent calls, since its content is never read
                ' afterwards.
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q2_Hardware_HardwareType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG1, Me.Q2_Hardware_HardwareType)
                If Me.Q3_Hardware_BoreRequirements Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", tmpQG1, Me.Q3_Hardware_BoreRequirements)
                If Me.Q4_Hardware_SemiActivePanelBoreRequirements Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", tmpQG1, Me.Q4_Hardware_SemiActivePanelBoreRequirements)
            End If
            ' The answers are copied only after both lookup stages, so each one reflects whichever
            ' source resolved that question.
            If Me.Q2_Hardware_HardwareType IsNot Nothing Then Me.QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            If Me.Q3_Hardware_BoreRequirements IsNot Nothing Then Me.QV3_Hardware_BoreRequirementsAnswer = Q3_Hardware_BoreRequirements.CurrentAnswerBackendName
            If Me.Q4_Hardware_SemiActivePanelBoreRequirements IsNot Nothing Then Me.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer = Q4_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the product type, the three "Hardware" answers and the "Mulling Construction
    ''' Method" answer from the "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNAIE221
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0
        Public CFNotSet_A11I519Crt As Boolean = True
        Public CF_A11I519Crt As Boolean
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I519Clt As Boolean = True
        Public CF_A11I519Clt As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Clt As Boolean = True
        Public CF_A11I520Clt As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Clt As Boolean = True
        Public CF_A11I521Clt As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Clt As Boolean = True
        Public CF_A11I522Clt As Boolean
        Public CFNotSet_A11I547Crt As Boolean = True
        Public CF_A11I547Crt As Boolean
        Public CFNotSet_A11I547Clt As Boolean = True
        Public CF_A11I547Clt As Boolean
        Public CFNotSet_A11I548Clt As Boolean = True
        Public CF_A11I548Clt As Boolean
        Public CFNotSet_A11I549Clt As Boolean = True
        Public CF_A11I549Clt As Boolean
        Public CFNotSet_A11I550Clt As Boolean = True
        Public CF_A11I550Clt As Boolean
        Public CFNotSet_AcI621Cac As Boolean = True
        Public CF_AcI621Cac As Boolean
        Public CFNotSet_A11I670C1 As Boolean = True
        Public CF_A11I670C1 As Boolean
        Public CFNotSet_A11I670C2 As Boolean = True
        Public CF_A11I670C2 As Boolean
        Public CFNotSet_A11I670C3 As Boolean = True
        Public CF_A11I670C3 As Boolean
        Public CFNotSet_A11I670C4 As Boolean = True
        Public CF_A11I670C4 As Boolean
        ''' <summary>
        ''' The CFNotSet_ flags start True and their CF_ values start False, as in the other
        ''' classes.
        ''' </summary>
        Public CFNotSet_AcI532Cstkw As Boolean = True
        Public CF_AcI532Cstkw As Boolean
        Public CFNotSet_AcI532Cwstk As Boolean = True
        Public CF_AcI532Cwstk As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_HardwareType As WeltaRia.Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        Public Q3_Hardware_BoreRequirements As WeltaRia.Question
        Public QV3_Hardware_BoreRequirementsAnswer As String
        Public Q6_Hardware_SemiActivePanelBoreRequirements As WeltaRia.Question
        Public QV6_Hardware_SemiActivePanelBoreRequirementsAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV5_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group1_Hardware Is Nothing Then Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Me.Group1_Hardware IsNot Nothing Then
                If Me.Q2_Hardware_HardwareType Is Nothing Then Me.Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
                If Me.Q3_Hardware_BoreRequirements Is Nothing Then Me.Q3_Hardware_BoreRequirements = Group1_Hardware.Questions("Bore Requirements")
                If Me.Q6_Hardware_SemiActivePanelBoreRequirements Is Nothing Then Me.Q6_Hardware_SemiActivePanelBoreRequirements = Group1_Hardware.Questions("Semi Active Panel Bore Requirements")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q2_Hardware_HardwareType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG1, Me.Q2_Hardware_HardwareType)
                If Me.Q3_Hardware_BoreRequirements Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", tmpQG1, Me.Q3_Hardware_BoreRequirements)
                ' This fallback is evaluated separately from the two calls above, so a locally
                ' found bore requirement does not prevent a parent search for this question.
                If Me.Q6_Hardware_SemiActivePanelBoreRequirements Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", tmpQG1, Me.Q6_Hardware_SemiActivePanelBoreRequirements)
            End If
            If Me.Q2_Hardware_HardwareType IsNot Nothing Then Me.QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            If Me.Q3_Hardware_BoreRequirements IsNot Nothing Then Me.QV3_Hardware_BoreRequirementsAnswer = Q3_Hardware_BoreRequirements.CurrentAnswerBackendName
            If Me.Q6_Hardware_SemiActivePanelBoreRequirements IsNot Nothing Then Me.QV6_Hardware_SemiActivePanelBoreRequirementsAnswer = Q6_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group4_UnitType Is Nothing Then Me.Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Me.Group4_UnitType IsNot Nothing Then
                If Me.Q5_UnitType_MullingConstructionMethod Is Nothing Then Me.Q5_UnitType_MullingConstructionMethod = Group4_UnitType.Questions("Mulling Construction Method")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q5_UnitType_MullingConstructionMethod Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpQG1, Me.Q5_UnitType_MullingConstructionMethod)
            End If
            ' QV5 stays Nothing when neither the window nor its parent yields the question.
            If Me.Q5_UnitType_MullingConstructionMethod IsNot Nothing Then Me.QV5_UnitType_MullingConstructionMethodAnswer = Q5_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs first, but none of the question lookups read iPType, so each
            ' step only needs oWindow.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the product type and the door and sidelite glass family answers, with each group
    ''' resolved in its own method.
    ''' </summary>
    Private Class WindowInfo_WNAIE571
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group1_DoorPanel Is Nothing Then Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Me.Group1_DoorPanel IsNot Nothing Then
                If Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then Me.Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQG1, Me.Q2_DoorPanel_DoorGlassFamily)
            End If
            If Me.Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group3_SidelitePanel Is Nothing Then Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Me.Group3_SidelitePanel IsNot Nothing Then
                If Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then Me.Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpQG1, Me.Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Me.Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the "Decorative Shelf" answer from the "Door Panel" group, falling back to the
    ''' parent window.
    ''' </summary>
    Private Class WindowInfo_WNAIE677
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DecorativeShelf As WeltaRia.Question
        Public QV2_DoorPanel_DecorativeShelfAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group1_DoorPanel Is Nothing Then Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Me.Group1_DoorPanel IsNot Nothing Then
                If Me.Q2_DoorPanel_DecorativeShelf Is Nothing Then Me.Q2_DoorPanel_DecorativeShelf = Group1_DoorPanel.Questions("Decorative Shelf")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_DecorativeShelf Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Decorative Shelf", tmpQG1, Me.Q2_DoorPanel_DecorativeShelf)
            End If
            ' The copied answer stays Nothing when the shelf question cannot be found anywhere.
            If Me.Q2_DoorPanel_DecorativeShelf IsNot Nothing Then Me.QV2_DoorPanel_DecorativeShelfAnswer = Q2_DoorPanel_DecorativeShelf.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the "Demo Door" answer from the "Unit Type" group and declares a CFNotSet_/CF_ pair
    ''' that starts True/False.
    ''' </summary>
    Private Class WindowInfo_WNAIE1050
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
        Public CF_IsThisWindowTheMainUnit As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_DemoDoor As WeltaRia.Question
        Public QV2_UnitType_DemoDoorAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group1_UnitType Is Nothing Then Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Me.Group1_UnitType IsNot Nothing Then
                If Me.Q2_UnitType_DemoDoor Is Nothing Then Me.Q2_UnitType_DemoDoor = Group1_UnitType.Questions("Demo Door")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q2_UnitType_DemoDoor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Demo Door", tmpQG1, Me.Q2_UnitType_DemoDoor)
            End If
            If Me.Q2_UnitType_DemoDoor IsNot Nothing Then Me.QV2_UnitType_DemoDoorAnswer = Q2_UnitType_DemoDoor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields and lookups as WindowInfo_WNAIE1050, so the two are built the same way
    ''' from a given window.
    ''' </summary>
    Private Class WindowInfo_WNAIE1051
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
        Public CF_IsThisWindowTheMainUnit As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_DemoDoor As WeltaRia.Question
        Public QV2_UnitType_DemoDoorAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            If Me.Group1_UnitType Is Nothing Then Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Me.Group1_UnitType IsNot Nothing Then
                If Me.Q2_UnitType_DemoDoor Is Nothing Then Me.Q2_UnitType_DemoDoor = Group1_UnitType.Questions("Demo Door")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                If Me.Q2_UnitType_DemoDoor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Demo Door", tmpQG1, Me.Q2_UnitType_DemoDoor)
            End If
            ' As in every class here, the answer name is a snapshot taken during construction.
            If Me.Q2_UnitType_DemoDoor IsNot Nothing Then Me.QV2_UnitType_DemoDoorAnswer = Q2_UnitType_DemoDoor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series id, the product type as both a value and text, and the door knocker and
    ''' door knocker quantity answers.
    ''' </summary>
    Private Class WindowInfo_WNAIE200
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' iSeriesID has no initializer, so it reads 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = 0
        ''' <summary>
        ''' sPType stays Nothing when no window is supplied, because InitOtherFields exits before
        ''' setting it.
        ''' </summary>
        Public sPType As String
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean
        Public CFNotSet_AcI621Cf As Boolean = True
        Public CF_AcI621Cf As Boolean
        Public CFNotSet_AcI621Csa As Boolean = True
        Public CF_AcI621Csa As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_DoorKnocker As WeltaRia.Question
        Public QV2_Hardware_DoorKnockerAnswer As String
        Public Q3_Hardware_DoorKnockerQuantity As WeltaRia.Question
        Public QV3_Hardware_DoorKnockerQuantityAnswer As String
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
            Me.iPType = oWindow.ProductType
            ' ProductType is read twice, so sPType always holds the text form of the same value
            ' stored in iPType.
            Me.sPType = oWindow.ProductType.ToString
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            ' One "Hardware" group lookup serves both knocker questions.
            If Me.Group1_Hardware Is Nothing Then Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Me.Group1_Hardware IsNot Nothing Then
                If Me.Q2_Hardware_DoorKnocker Is Nothing Then Me.Q2_Hardware_DoorKnocker = Group1_Hardware.Questions("Door Knocker")
                If Me.Q3_Hardware_DoorKnockerQuantity Is Nothing Then Me.Q3_Hardware_DoorKnockerQuantity = Group1_Hardware.Questions("Door Knocker Quantity")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim tmpQG1 As QuestionGroup = Nothing
                ' Each knocker question falls back to the parent separately, so one can come from
                ' the window and the other from the parent.
                If Me.Q2_Hardware_DoorKnocker Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", tmpQG1, Me.Q2_Hardware_DoorKnocker)
                If Me.Q3_Hardware_DoorKnockerQuantity Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker Quantity", tmpQG1, Me.Q3_Hardware_DoorKnockerQuantity)
            End If
            If Me.Q2_Hardware_DoorKnocker IsNot Nothing Then Me.QV2_Hardware_DoorKnockerAnswer = Q2_Hardware_DoorKnocker.CurrentAnswerBackendName
            ' The quantity is kept as the backend answer name string like every other answer;
            ' nothing here converts it to a number.
            If Me.Q3_Hardware_DoorKnockerQuantity IsNot Nothing Then Me.QV3_Hardware_DoorKnockerQuantityAnswer = Q3_Hardware_DoorKnockerQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' The window is stored before InitOtherFields and InitQuestions1, because both exit at
            ' once when oWindow is Nothing.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
    ''' <summary> Used to store temporary info on a window and for caching values </summary>
    Partial Private Class WindowInfo_WNAIE1037
    End Class

End Class
