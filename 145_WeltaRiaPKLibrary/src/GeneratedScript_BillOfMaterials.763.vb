' Nested classes each take a WeltaRia.AWindow and, in their constructors, copy a fixed set of
' values from it into public fields. Those values are question groups, questions with their
' current backend answer names, the Frame Width dimension, the base product type, the series ID,
' or the product type text. Control runs from the constructor through the Init methods in a set
' order, and each Init method returns at once when the window is Nothing, so a null window leaves
' every field at its declared default. A question is looked up by group and question name on the
' window first, and the parent window's FindQuestion is asked only when that lookup yields
' Nothing. Answer strings and dimension values are snapshots taken at construction, while the
' Question and Dimension references stay available for later reads.
#Region "Imports"

Imports System
Imports System.Math
Imports WeltaRia
Imports WeltaRia.IPEExtensions

#End Region


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Variables - Window"

    Partial Private Class WindowInfo_WNPV555

        ''' <summary>
        ''' The window is stored before the Init calls because both of them read oWindow and quit
        ''' when it is Nothing; calling them first would leave every looked-up field empty.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

        'Group3_DoorPanel

        <JitInPKCaching()> Private Sub InitQuestions2()
            ' A null window leaves the door panel group, both questions and both answer strings at
            ' their defaults.
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group3_DoorPanel
            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' QuestionGroups is indexed by the group's display name; when the group is absent
            ' neither question is read from it, and both stay Nothing so the parent lookup below
            ' can try.
            If Not Group3_DoorPanel Is Nothing Then
                Q4_DoorPanel_PrestigeMouldingInstallation = Group3_DoorPanel.Questions("Prestige Moulding Installation")
                Q5_DoorPanel_SteelSlabStyle = Group3_DoorPanel.Questions("Steel Slab Style")
            End If

            ' The parent is asked only for questions still Nothing, so a question found on this
            ' window is never replaced by the parent's. The two questions resolve independently:
            ' Prestige Moulding Installation may come from this window while Steel Slab Style
            ' comes from the parent.
            If Not oWindow.ParentWindow Is Nothing Then
                ' oDummy is passed in the group position of FindQuestion and is not read
                ' afterward; only the question argument is used here.
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                If Q4_DoorPanel_PrestigeMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Installation", oDummy, Q4_DoorPanel_PrestigeMouldingInstallation)
                If Q5_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oDummy, Q5_DoorPanel_SteelSlabStyle)
            End If

            ' The answer is copied once, so if the question's answer changes later this string
            ' keeps the old backend name until a new instance is built; when neither window has
            ' the question it stays Nothing.
            If Not Q4_DoorPanel_PrestigeMouldingInstallation Is Nothing Then
                QV4_DoorPanel_PrestigeMouldingInstallationAnswer = Q4_DoorPanel_PrestigeMouldingInstallation.CurrentAnswerBackendName
            End If
            ' Same rule for Steel Slab Style: Nothing when the question exists on neither window.
            If Not Q5_DoorPanel_SteelSlabStyle Is Nothing Then
                QV5_DoorPanel_SteelSlabStyleAnswer = Q5_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Holds the sidelite and door panel moulding-installation questions of one window, each
    ''' resolved on the window first and then on its parent.
    ''' </summary>
    Private Class WindowInfo_WNPV556
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' InitQuestions1 fills only sidelite fields and InitQuestions2 only door fields, so their
        ''' order does not change the result, but oWindow must be assigned before either runs.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

        ''' <summary>
        ''' Nothing when the window is Nothing or has no Sidelite Panel group; it is never filled
        ''' from the parent, because the parent lookup discards the group it is given.
        ''' </summary>
        Public Group1_SidelitePanel As WeltaRia.QuestionGroup
        'Group1_SidelitePanel

        Public Q2_SidelitePanel_SidelitePrestigeMouldingInstallation As WeltaRia.Question
        ''' <summary>
        ''' Backend name of the current answer, or Nothing when the question is found on neither
        ''' window.
        ''' </summary>
        Public QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer As String

        ''' <summary>
        ''' Resolves the sidelite question in two steps, first this window's group, then the parent
        ''' window, and copies the answer name only once a question is in hand.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_SidelitePanel
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            ' A missing group skips the direct lookup, leaving the question Nothing for the
            ' fallback.
            If Not Group1_SidelitePanel Is Nothing Then
                Q2_SidelitePanel_SidelitePrestigeMouldingInstallation = Group1_SidelitePanel.Questions("Sidelite Prestige Moulding Installation")
            End If

            ' With no parent window a question missing here simply stays Nothing; no error is
            ' raised.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                ' The question field is passed so FindQuestion can fill it; oDummy takes the group
                ' argument and is dropped.
                If Q2_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Installation", oDummy, Q2_SidelitePanel_SidelitePrestigeMouldingInstallation)
            End If

            ' Guarding on Nothing keeps a missing question from throwing when its answer is read.
            If Not Q2_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing Then
                QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer = Q2_SidelitePanel_SidelitePrestigeMouldingInstallation.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Same lookup rules as the sidelite group: Nothing when absent on this window, and not
        ''' taken from the parent.
        ''' </summary>
        Public Group3_DoorPanel As WeltaRia.QuestionGroup
        'Group3_DoorPanel

        Public Q4_DoorPanel_PrestigeMouldingInstallation As WeltaRia.Question
        Public QV4_DoorPanel_PrestigeMouldingInstallationAnswer As String

        ''' <summary>
        ''' Mirrors InitQuestions1 for the Door Panel group and its Prestige Moulding Installation
        ''' question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group3_DoorPanel
            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group3_DoorPanel Is Nothing Then
                Q4_DoorPanel_PrestigeMouldingInstallation = Group3_DoorPanel.Questions("Prestige Moulding Installation")
            End If

            ' Parent fallback again runs only after the direct lookup has left the question
            ' Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                If Q4_DoorPanel_PrestigeMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Installation", oDummy, Q4_DoorPanel_PrestigeMouldingInstallation)
            End If

            ' QV4 stays Nothing if neither window has the question.
            If Not Q4_DoorPanel_PrestigeMouldingInstallation Is Nothing Then
                QV4_DoorPanel_PrestigeMouldingInstallationAnswer = Q4_DoorPanel_PrestigeMouldingInstallation.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Captures only the window's base product type.
    ''' </summary>
    Private Class WindowInfo_WNPV544
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        ''' <summary>
        ''' A null window leaves 0, the same value a window whose base product type is itself 0
        ''' would give, so 0 alone does not show whether a window was supplied.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' Read once at construction; later changes to the window's base product type are not
            ' reflected here.
            iBasePType = oWindow.BaseProductType
        End Sub

    End Class

    ''' <summary>
    ''' Combines the base product type with the answer to Operating Panel (Exterior View) in the
    ''' Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNPV545
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 write separate fields, so each is filled whatever the
        ''' other finds; both need oWindow set first.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        Public Group1_UnitType As WeltaRia.QuestionGroup
        'Group1_UnitType

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        ''' <summary>
        ''' Nothing when the question is found on neither this window nor its parent.
        ''' </summary>
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Looks up Unit Type on this window, falls back to the parent for the question only, then
        ''' copies the answer's backend name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_UnitType
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            ' The parent is asked only when this window gave no question, whether its group was
            ' missing or the group lacked the question.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oDummy, Q2_UnitType_OperatingPanelExteriorView)
            End If

            ' Reading CurrentAnswerBackendName only after this check keeps a missing question from
            ' throwing.
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Same fields and lookups as WindowInfo_WNPV545; each instance reads whatever window it is
    ''' built with.
    ''' </summary>
    Private Class WindowInfo_WNPV546
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' oWindow is assigned first so both Init methods see it; otherwise each exits and the
        ''' fields keep their defaults.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        Public Group1_UnitType As WeltaRia.QuestionGroup
        'Group1_UnitType

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' The Unit Type question is read from this window, or from the parent when missing here;
        ''' the answer string stays Nothing if neither has it.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_UnitType
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oDummy, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Same fields and lookups as WindowInfo_WNPV545, in a separate class.
    ''' </summary>
    Private Class WindowInfo_WNPV547
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        Public Group1_UnitType As WeltaRia.QuestionGroup
        'Group1_UnitType

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        ''' <summary>
        ''' Snapshot of the answer at construction time, not a live value.
        ''' </summary>
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_UnitType
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                ' oDummy only fills the group argument of FindQuestion; Group1_UnitType is not
                ' updated from the parent.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oDummy, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Reads the Frame Width dimension of one window.
    ''' </summary>
    Private Class WindowInfo_WNPV548
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub

        ''' <summary>
        ''' Found by name on this window only; unlike questions, dimensions have no parent fallback.
        ''' </summary>
        Public D1_FrameWidthFree As WeltaRia.Dimension
        'D1_FrameWidthFree
        Public DV1_FrameWidthValue As Single = -1.0

        ''' <summary>
        ''' The dimension field is passed so FindDimension can fill it; the value is copied only
        ''' when something was found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'D1_FrameWidthFree
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            ' DV1 keeps -1.0 unless the dimension is found, so -1 marks a missing Frame Width or a
            ' null window: a found width of 36 sets DV1 to 36, a missing one leaves -1.
            If Not D1_FrameWidthFree Is Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Holds the base product type plus the glass quantity answers for the sidelite and door
    ''' panels.
    ''' </summary>
    Private Class WindowInfo_WNPV538
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' The three Init methods write disjoint fields, so their order affects nothing but each
        ''' needs oWindow set beforehand.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        Public Group1_SidelitePanel As WeltaRia.QuestionGroup
        'Group1_SidelitePanel

        Public Q2_SidelitePanel_SideliteGlassQuantity As WeltaRia.Question
        ''' <summary>
        ''' Kept as the answer's backend name string; it is not converted to a number, and stays
        ''' Nothing when the question is missing everywhere.
        ''' </summary>
        Public QV2_SidelitePanel_SideliteGlassQuantityAnswer As String

        Public Group3_DoorPanel As WeltaRia.QuestionGroup
        'Group3_DoorPanel

        Public Q4_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV4_DoorPanel_GlassQuantityAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Resolves Sidelite Glass Quantity on this window, then the parent, then copies its answer
        ''' name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_SidelitePanel
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group1_SidelitePanel Is Nothing Then
                Q2_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If

            ' A question found directly on this window skips the parent lookup entirely.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", oDummy, Q2_SidelitePanel_SideliteGlassQuantity)
            End If

            If Not Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                QV2_SidelitePanel_SideliteGlassQuantityAnswer = Q2_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves Glass Quantity in the Door Panel group by the same two-step lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group3_DoorPanel
            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group3_DoorPanel Is Nothing Then
                Q4_DoorPanel_GlassQuantity = Group3_DoorPanel.Questions("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                ' The door and sidelite questions fall back separately, so one may come from the
                ' parent while the other does not.
                If Q4_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oDummy, Q4_DoorPanel_GlassQuantity)
            End If

            ' QV4 stays Nothing if neither window has the question.
            If Not Q4_DoorPanel_GlassQuantity Is Nothing Then
                QV4_DoorPanel_GlassQuantityAnswer = Q4_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Reads the Frame Width dimension, with -1.0 left as the value when it is missing.
    ''' </summary>
    Private Class WindowInfo_WNPV513
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub

        Public D1_FrameWidthFree As WeltaRia.Dimension
        'D1_FrameWidthFree
        Public DV1_FrameWidthValue As Single = -1.0

        ''' <summary>
        ''' Exits on a null window before FindDimension, leaving the dimension Nothing and its value
        ''' -1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'D1_FrameWidthFree
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            ' Only a found dimension overwrites the -1.0 marker.
            If Not D1_FrameWidthFree Is Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Holds the series ID and the Frame Width dimension of one window.
    ''' </summary>
    Private Class WindowInfo_WNPV542
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitDimensions()
        End Sub

        ''' <summary>
        ''' 0 when the window is Nothing, since it has no initializer and InitOtherFields exits
        ''' early.
        ''' </summary>
        Public iSeriesID As Integer
        'iSeriesID

        Public D1_FrameWidthFree As WeltaRia.Dimension
        'D1_FrameWidthFree
        Public DV1_FrameWidthValue As Single = -1.0

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Dimension lookup does not consult the parent window; a missing Frame Width leaves DV1 at
        ''' -1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'D1_FrameWidthFree
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            If Not D1_FrameWidthFree Is Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Keeps the window's product type as text.
    ''' </summary>
    Private Class WindowInfo_WNPV543
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        ''' <summary>
        ''' Nothing when the window is Nothing; otherwise the ToString form of ProductType.
        ''' </summary>
        Public sPType As String
        'sPType

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' Converted once, so comparisons on sPType are string comparisons against that text.
            sPType = oWindow.ProductType.ToString()
        End Sub

    End Class

    ''' <summary>
    ''' Captures only the base product type, with the same rules as WindowInfo_WNPV544.
    ''' </summary>
    Private Class WindowInfo_WNPV523
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' A null window skips this line and leaves iBasePType at 0.
            iBasePType = oWindow.BaseProductType
        End Sub

    End Class

    ''' <summary>
    ''' Another holder of just the base product type, read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNPV522
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

    End Class

    ''' <summary>
    ''' Holds only the window's series ID.
    ''' </summary>
    Private Class WindowInfo_WNPV524
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        Public iSeriesID As Integer
        'iSeriesID

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' Copied at construction; a null window leaves 0.
            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

    ''' <summary>
    ''' Holds the Lock Type answer from the Hardware group.
    ''' </summary>
    Private Class WindowInfo_WNPV525
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        Public Group1_Hardware As WeltaRia.QuestionGroup
        'Group1_Hardware

        Public Q2_Hardware_LockType As WeltaRia.Question
        ''' <summary>
        ''' Backend answer name, or Nothing when Lock Type exists on neither this window nor its
        ''' parent.
        ''' </summary>
        Public QV2_Hardware_LockTypeAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_Hardware
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                ' Parent lookup happens only when the direct one failed and a parent exists.
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oDummy, Q2_Hardware_LockType)
            End If

            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Same base product type and Operating Panel (Exterior View) lookup as WindowInfo_WNPV545.
    ''' </summary>
    Private Class WindowInfo_WNPV526
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        Public Group1_UnitType As WeltaRia.QuestionGroup
        'Group1_UnitType

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_UnitType
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                ' Fallback runs only while the question is still Nothing, so this window's own
                ' question wins.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oDummy, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Same fields and lookups as WindowInfo_WNPV545.
    ''' </summary>
    Private Class WindowInfo_WNPV527
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        Public Group1_UnitType As WeltaRia.QuestionGroup
        'Group1_UnitType

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_UnitType
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oDummy, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                ' Copied once; later answer changes need a new instance to show up here.
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Reads only Frame Width; -1.0 stands for not found.
    ''' </summary>
    Private Class WindowInfo_WNPV512
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub

        Public D1_FrameWidthFree As WeltaRia.Dimension
        'D1_FrameWidthFree
        Public DV1_FrameWidthValue As Single = -1.0

        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'D1_FrameWidthFree
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            ' A null dimension is skipped so reading Value cannot throw.
            If Not D1_FrameWidthFree Is Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Same Hardware Lock Type lookup as WindowInfo_WNPV525.
    ''' </summary>
    Private Class WindowInfo_WNPV520
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        Public Group1_Hardware As WeltaRia.QuestionGroup
        'Group1_Hardware

        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            'Group1_Hardware
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummy As WeltaRia.QuestionGroup = Nothing
                ' oDummy takes the group argument and is never read; only Q2_Hardware_LockType is
                ' used afterward.
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oDummy, Q2_Hardware_LockType)
            End If

            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Holds only the base product type.
    ''' </summary>
    Private Class WindowInfo_WNPV521
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        Public iBasePType As WeltaRia.ProductTypes = 0
        'iBasePType

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

    End Class

    ''' <summary>
    ''' Holds only the series ID, left at 0 for a null window.
    ''' </summary>
    Private Class WindowInfo_WNPV507
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        Public iSeriesID As Integer
        'iSeriesID

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

    ''' <summary>
    ''' Holds only the series ID, read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNPV481
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        Public iSeriesID As Integer
        'iSeriesID

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

    ''' <summary>
    ''' Holds only the series ID, read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNPV483
        Public oWindow As WeltaRia.AWindow

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        Public iSeriesID As Integer
        'iSeriesID

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

    Partial Private Class WindowInfo_WNPV452
        ''' <summary>
        ''' Window every lookup reads; it must be set before InitOtherFields runs, or that method
        ''' exits without reading anything.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' Declared without an initializer, so it starts at the enum's zero value, the same start
        ''' the other classes set explicitly.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes
        'iBasePType

        Public Group1_UnitType As WeltaRia.QuestionGroup
        'Group1_UnitType

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        ''' <summary>
        ''' Nothing until an answer name is assigned.
        ''' </summary>
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Returns early on a null window, leaving iBasePType at zero.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

    End Class
#End Region

End Class
