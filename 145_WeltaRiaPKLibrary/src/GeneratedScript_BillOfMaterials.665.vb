' Builds read-only snapshots of single windows for bill-of-materials script code, one private
' nested class per window rule, plus one holder for a window set. Each constructor stores the
' given AWindow and then runs its init routines in a fixed order. They copy plain window data such
' as series ID and product types, then look up named questions. A question is looked up first in
' the window's own question groups and then, if missing, through the parent window's FindQuestion.
' Each found question's current answer backend name is cached as a string. Nothing is shared
' between the snapshot classes, and a missing window or question leaves that field at its default.
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.DataAccessInterface





Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Snapshot of one window's series ID and its "Unit Type" / "Unit Type" answer. All fields are
    ''' public and are filled once, in the constructor. They are not refreshed if the window changes
    ''' later.
    ''' </summary>
    Private Class WindowInfo_WNPE455

        ''' <summary>
        ''' Source window for every other field. If it is Nothing, both init routines return at once
        ''' and every field keeps its default (0 or Nothing).
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Copies the series ID. The early return keeps a Nothing window from throwing here, which
        ''' would otherwise abort construction.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            ' The group indexer's result is null-checked below, so the code treats Nothing as
            ' "this window has no such group" and leaves the question unset for the parent
            ' fallback.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If


            ' The parent fallback runs only when the window has a parent and the local lookup left
            ' the question Nothing. A question found locally is never replaced by the parent's.
            ' With no parent, a missing question simply stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", grp, Q2_UnitType_UnitType)
                End If


            End If
            ' The answer is read only after both lookups. Either source can supply the question,
            ' and this single null check covers both. If neither finds it, the answer string stays
            ' Nothing rather than empty.
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 each guard against a Nothing window on their own, so
        ''' either order would work. The call order only fixes when each field is first set.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPE455: series ID plus the cached "Unit Type" answer
    ''' from the "Unit Type" group, with the parent-window fallback.
    ''' </summary>
    Private Class WindowInfo_WNPE454

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            ' Without this guard the QuestionGroups access below would fail on a window-less
            ' snapshot. Construction would then throw instead of giving an empty snapshot.
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", grp, Q2_UnitType_UnitType)
                End If


            End If
            ' Holds Nothing when neither the window nor its parent yields the question. Callers
            ' comparing this string should expect Nothing as well as real backend names.
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' A third copy of the series-ID plus "Unit Type" snapshot pattern. Its fields and order of
    ''' steps match WindowInfo_WNPE455 exactly.
    ''' </summary>
    Private Class WindowInfo_WNPE456

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            ' Group and question names are matched as the literal strings shown, so a renamed
            ' group or question in the window data leaves these fields Nothing.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", grp, Q2_UnitType_UnitType)
                End If


            End If
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Like the single-question "Unit Type" snapshots, but it also caches "Operating Panel
    ''' (Exterior View)" from the same group. Each question has its own null check and fallback.
    ''' </summary>
    Private Class WindowInfo_WNPE452

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_OperatingPanelExteriorView As Question
        Public QV3_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            ' One group lookup feeds both questions. If the group is missing, both stay Nothing
            ' here and both go on to the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                ' Looked up independently of the first question. The window's group may hold one
                ' of the two questions and not the other.
                Q3_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                ' Each question is checked and fetched from the parent on its own. Example: if the
                ' local group gave "Unit Type" but not "Operating Panel (Exterior View)", only the
                ' second call runs. If the parent also yields nothing, QV2 holds the backend name
                ' while QV3 stays Nothing.
                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", grp, Q2_UnitType_UnitType)
                End If
                If Q3_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", grp, Q3_UnitType_OperatingPanelExteriorView)
                End If


            End If
            ' The two answer reads are separate, so one cached answer can be set while the other
            ' is Nothing.
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV3_UnitType_OperatingPanelExteriorViewAnswer = Q3_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Caches series ID, base product type and the "Operating Panel (Exterior View)" answer from
    ''' the "Unit Type" group. The question lookup follows the same local-then-parent order as the
    ''' other snapshots.
    ''' </summary>
    Private Class WindowInfo_WNPE451

        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Kept as the ProductTypes enum value rather than text. It starts at 0 and keeps that
        ''' value when no window is given, so 0 here can also mean "no window".
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            ' Read from the window in the same guarded step as the series ID, so both are set
            ' together or both keep their defaults.
            iBasePType = oWindow.BaseProductType

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If


            ' A local grp is declared for the FindQuestion call, but only the question field is
            ' read after it.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", grp, Q2_UnitType_OperatingPanelExteriorView)
                End If

            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Same fields and steps as WindowInfo_WNPE451: series ID, base product type as an enum, and
    ''' the "Operating Panel (Exterior View)" answer.
    ''' </summary>
    Private Class WindowInfo_WNPE449

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = 0
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            ' As in the other base-type snapshots, this keeps the enum value itself. The 0 default
            ' stands whenever the window is Nothing.
            iBasePType = oWindow.BaseProductType

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", grp, Q2_UnitType_OperatingPanelExteriorView)
                End If

            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Another snapshot with the WindowInfo_WNPE451 layout: series ID, base product type and the
    ''' "Operating Panel (Exterior View)" answer.
    ''' </summary>
    Private Class WindowInfo_WNPE450

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = 0
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", grp, Q2_UnitType_OperatingPanelExteriorView)
                End If

            End If
            ' This answer is Nothing if the question is found in neither the window's "Unit Type"
            ' group nor through the parent.
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Same layout as WindowInfo_WNPE451. Only the cached answer depends on the question lookup;
    ''' the series and base type come straight from the window.
    ''' </summary>
    Private Class WindowInfo_WNPE448

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = 0
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", grp, Q2_UnitType_OperatingPanelExteriorView)
                End If

            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Question-only snapshot: the "Door Model" answer from the "Garden" group, with no series or
    ''' product-type fields. Its constructor therefore runs just InitQuestions1.
    ''' </summary>
    Private Class WindowInfo_WNPE460

        Public oWindow As AWindow
        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            ' If the window has no "Garden" group, the question stays Nothing here and only the
            ' parent fallback can supply it.
            Group1_Garden = oWindow.QuestionGroups("Garden")

            If Not Group1_Garden Is Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q2_Garden_DoorModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", grp, Q2_Garden_DoorModel)
                End If


            End If
            ' The cached answer is the question's backend name at construction time. Later answer
            ' changes on the window are not reflected here.
            If Not Q2_Garden_DoorModel Is Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Same as WindowInfo_WNPE460: only the "Garden" / "Door Model" answer, found locally first and
    ''' then through the parent window.
    ''' </summary>
    Private Class WindowInfo_WNPE461

        Public oWindow As AWindow
        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Garden = oWindow.QuestionGroups("Garden")

            If Not Group1_Garden Is Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q2_Garden_DoorModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", grp, Q2_Garden_DoorModel)
                End If


            End If
            If Not Q2_Garden_DoorModel Is Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' With no InitOtherFields in this class, the constructor only stores the window and
        ''' resolves the one question.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Caches series ID and both product types as text, the "Glass" / "Glazing Method" answer, and
    ''' five flag pairs. The flags are declared here, but the constructor and init routines never
    ''' assign them.
    ''' </summary>
    Private Class WindowInfo_WNPE390

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public sPType As String
        Public sBasePType As String
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and its CF_ partner starts False. Since nothing in this
        ''' class writes them, a freshly built snapshot always reports every pair as not set.
        ''' </summary>
        Public CFNotSet_AcI755Cmts As Boolean = True
        Public CF_AcI755Cmts As Boolean
        Public CFNotSet_AcI755Cpto As Boolean = True
        Public CF_AcI755Cpto As Boolean
        Public CFNotSet_AcI755CDNO As Boolean = True
        Public CF_AcI755CDNO As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            ' ToString on the product-type values stores their text form here. Code compares these
            ' as strings instead of enum values, and with a Nothing window both stay Nothing.
            sPType = oWindow.ProductType.ToString  'sets sPType
            sBasePType = oWindow.BaseProductType.ToString  'sets sBasePType


        End Sub


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Glass = oWindow.QuestionGroups("Glass")

            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q2_Glass_GlazingMethod Is Nothing Then
                    ' Falls back to the parent window only when the window's own "Glass" group did
                    ' not give "Glazing Method".
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", grp, Q2_Glass_GlazingMethod)
                End If


            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Minimal snapshot that only copies the series ID. It has no question lookups, so the
    ''' constructor calls just InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNPE434

        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' With a Nothing window this stays 0, so a series ID of 0 cannot be told apart from a
            ' missing window.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()

        End Sub

    End Class

    ''' <summary>
    ''' Another series-ID-only snapshot with the same behaviour as WindowInfo_WNPE434.
    ''' </summary>
    Private Class WindowInfo_WNPE436

        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()

        End Sub

    End Class

    ''' <summary>
    ''' Holds the window and one flag pair only. The constructor stores the window and reads nothing
    ''' from it, so the flags keep their defaults (NotSet True, value False) until other code writes
    ''' them.
    ''' </summary>
    Private Class WindowInfo_WNPE418

        Public oWindow As AWindow
        Public CFNotSet_AcI776CMTO As Boolean = True
        Public CF_AcI776CMTO As Boolean
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub


    End Class

    ''' <summary>
    ''' Series-ID-only snapshot, identical in behaviour to WindowInfo_WNPE434.
    ''' </summary>
    Private Class WindowInfo_WNPE431

        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()

        End Sub

    End Class

    ''' <summary>
    ''' Widest snapshot here. It stores the product type as an enum and the base product type as
    ''' text, plus answers from three groups: "Glass", "Sidelite Panel" and "Door Panel". Each group
    ''' is resolved by its own init routine, and four flag pairs are declared but never assigned in
    ''' this class.
    ''' </summary>
    Private Class WindowInfo_WNPE446
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public sBasePType As String
        Public CFNotSet_AcI755Cpto As Boolean = True
        Public CF_AcI755Cpto As Boolean
        Public CFNotSet_AcI755Cmts As Boolean = True
        Public CF_AcI755Cmts As Boolean
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI873Cgto As Boolean = True
        Public CF_AcI873Cgto As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q5_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Group6_DoorPanel As QuestionGroup
        Public Q7_DoorPanel_DoorGlassFamily As Question
        Public QV7_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q8_DoorPanel_StandardGlazingMethod As Question
        Public QV8_DoorPanel_StandardGlazingMethodAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' Unlike sBasePType on the next line, this keeps the raw enum value, and it stays 0
            ' without a window.
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString  'sets sBasePType


        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Glass = oWindow.QuestionGroups("Glass")

            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q2_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", grp, Q2_Glass_GlazingMethod)
                End If


            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then Return

            ' The sidelite group is looked up separately from the glass group, so a missing
            ' "Glass" group does not affect these two questions.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")

            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
                ' The sidelite glazing question has its own name, "Sidelite Standard Glazing
                ' Method", which is distinct from the door panel's "Standard Glazing Method"
                ' below.
                Q5_SidelitePanel_SideliteStandardGlazingMethod = Group3_SidelitePanel.Questions("Sidelite Standard Glazing Method")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                ' Each sidelite question is fetched from the parent on its own. One may come
                ' locally and the other from the parent.
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", grp, Q4_SidelitePanel_SideliteGlassFamily)
                End If
                If Q5_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", grp, Q5_SidelitePanel_SideliteStandardGlazingMethod)
                End If


            End If
            If Not Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q5_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
                QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q5_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions3()

            If oWindow Is Nothing Then Return

            ' Door panel questions follow the same local-then-parent pattern. A missing "Door
            ' Panel" group sends both questions to the parent fallback.
            Group6_DoorPanel = oWindow.QuestionGroups("Door Panel")

            If Not Group6_DoorPanel Is Nothing Then
                Q7_DoorPanel_DoorGlassFamily = Group6_DoorPanel.Questions("Door Glass Family")
                ' The plain name "Standard Glazing Method" is matched within the "Door Panel"
                ' group only. It is also passed with "Door Panel" in the parent fallback, so it
                ' does not pick up the sidelite question.
                Q8_DoorPanel_StandardGlazingMethod = Group6_DoorPanel.Questions("Standard Glazing Method")
            End If


            If Not oWindow.ParentWindow Is Nothing Then
                Dim grp As QuestionGroup = Nothing

                If Q7_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", grp, Q7_DoorPanel_DoorGlassFamily)
                End If
                If Q8_DoorPanel_StandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", grp, Q8_DoorPanel_StandardGlazingMethod)
                End If


            End If
            If Not Q7_DoorPanel_DoorGlassFamily Is Nothing Then
                QV7_DoorPanel_DoorGlassFamilyAnswer = Q7_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            ' Each of the five cached answers here is set independently. Any mix of set and
            ' Nothing answers is possible after construction.
            If Not Q8_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV8_DoorPanel_StandardGlazingMethodAnswer = Q8_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Runs InitOtherFields and the three question groups in sequence. Each step guards against
        ''' a Nothing window itself, so none depends on an earlier one having succeeded.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()
            Call Me.InitQuestions1()
            Call Me.InitQuestions2()
            Call Me.InitQuestions3()

        End Sub

    End Class


    ''' <summary>
    ''' Series-ID-only snapshot with the same behaviour as WindowInfo_WNPE434.
    ''' </summary>
    Private Class WindowInfo_WNPE440

        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()

        End Sub

    End Class

    ''' <summary>
    ''' Series-ID-only snapshot, again matching WindowInfo_WNPE434.
    ''' </summary>
    Private Class WindowInfo_WNPE441

        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call Me.InitOtherFields()

        End Sub

    End Class


    Partial Private Class WindowSetInfo_WNPE442

        ''' <summary>
        ''' Window-set holder with a set reference and a series number. No code in this declaration
        ''' assigns either field, so they stay Nothing and 0 unless set elsewhere in the partial
        ''' class.
        ''' </summary>
        Public windowSet As AWindowset
        Public iWSSeries As Integer
    End Class

End Class
