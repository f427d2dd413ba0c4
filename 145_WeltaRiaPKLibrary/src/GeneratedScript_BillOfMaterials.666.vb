' Nested snapshot classes for the bill-of-materials script: each constructor stores a window (or
' grille app) and copies a few values from it at build time, such as a series ID, a product type,
' or the backend name of the current answer to a named question. Classes that read a question look
' it up by group and question name on the window itself, fall back to the parent window if that
' fails, and only then read the answer. Every Init step exits early on a Nothing argument, so that
' snapshot keeps its defaults: zero, False, or Nothing. The class never refreshes the copied
' values, so later changes on the window show up only in a newly built snapshot.
Option Strict Off

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE417
        ''' <summary>
        ''' Only the window reference is stored here; this part of the class reads no property from
        ''' it.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Each of the ten CFNotSet_ flags starts True when an instance is created, and no code in
        ''' this class sets any of them to False.
        ''' </summary>
        Public CFNotSet_AcI776CMTO As Boolean = True
        Public CFNotSet_A133I755Cmto As Boolean = True
        Public CFNotSet_A134I755Cmto As Boolean = True
        Public CFNotSet_A178I755Cmto As Boolean = True
        Public CFNotSet_A179I755Cmto As Boolean = True
        Public CFNotSet_A180I755Cmto As Boolean = True
        Public CFNotSet_A181I755Cmto As Boolean = True
        Public CFNotSet_A182I755Cmto As Boolean = True
        Public CFNotSet_A176I755Cmto As Boolean = True
        Public CFNotSet_A177I755Cmto As Boolean = True

        ''' <summary>
        ''' Accepts Nothing without a check, because nothing here reads from the window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of a grille app: keeps the reference and copies its GAI value into iGAI once, at
    ''' construction.
    ''' </summary>
    Private Class GrilleAppInfo_WNPE417
        Public ga As AGrilleApp
        Public iGAI As Integer

        ''' <summary>
        ''' With ga Nothing, iGAI stays at the Integer default of 0, so a 0 here can mean either a
        ''' missing app or a real GAI of 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

        ''' <summary>
        ''' The field must be assigned before InitOtherFields runs, because that method reads the
        ''' field, not this parameter; swapping the two lines would leave iGAI at 0.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series-only snapshot: the only value copied from the window is its SeriesID.
    ''' </summary>
    Private Class WindowInfo_WNPE395
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Read once here; if SeriesID later changes on the window, this copy keeps the old
            ' number.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot holding the series ID plus the current answer to the Exterior Frame Material
    ''' question in the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNPE408
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        'Group_Frame
        Public Group1_Frame As QuestionGroup

        'Exterior Frame Material
        Public Q2_Frame_ExteriorFrameMaterial As Question
        ''' <summary>
        ''' Stays Nothing when the question can't be found on this window or its parent, so callers
        ''' comparing it to a string must allow for Nothing.
        ''' </summary>
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Two-stage lookup: first the window's own Frame group, then, only if the question is
        ''' still Nothing and a parent window exists, a search of the parent; the answer is read
        ''' only after both stages.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The result is tested for Nothing before use, so a window without a Frame group goes
            ' straight to the parent fallback instead of failing on the next call.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If
            ' A top-level window with no parent gets no fallback, and the question simply stays
            ' Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Receives the group FindQuestion works with; it is local and dropped when the
                ' method ends, so only the question field keeps a result.
                Dim parentGroup As QuestionGroup = Nothing
                ' The question field itself is handed to FindQuestion, and the check below reads
                ' the field again, so a question FindQuestion stores there is the one whose answer
                ' gets copied.
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", parentGroup, Q2_Frame_ExteriorFrameMaterial)
            End If
            ' Reads the backend name of the current answer, not a display text, so comparisons
            ' against it have to use backend names.
            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 write separate fields and don't read each other's
        ''' results, so their order doesn't change the outcome; both need oWindow to be set first.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same two-stage lookup as WindowInfo_WNPE408, applied to the Interior Frame Material question
    ''' in the Frame group, alongside the series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE381
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer


        'Group_Frame
        Public Group1_Frame As QuestionGroup

        'Interior Frame Material
        Public Q2_Frame_InteriorFrameMaterial As Question
        ''' <summary>
        ''' Stays Nothing if the question is missing from both this window and its parent.
        ''' </summary>
        Public QV2_Frame_InteriorFrameMaterialAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Own Frame group first, parent window second, answer last; the fallback runs only while
        ''' the question is still Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                ' The lookup uses the same group and question names as the direct search above, so
                ' a parent holding the question under another group name won't match.
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", parentGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Series-only snapshot, built like WindowInfo_WNPE395.
    ''' </summary>
    Private Class WindowInfo_WNPE406
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus the current answer to the Complete Door question in the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNPE414
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        'Group_Frame
        Public Group1_Frame As QuestionGroup

        'Complete Door
        Public Q2_Frame_CompleteDoor As Question
        Public QV2_Frame_CompleteDoorAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Looks up Complete Door on the window's own Frame group, then on the parent window if
        ''' still missing, then copies the answer's backend name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", parentGroup, Q2_Frame_CompleteDoor)
            End If
            If Not Q2_Frame_CompleteDoor Is Nothing Then QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Copies the window's base product type as text and holds two pairs of CF flags that start in
    ''' their default state.
    ''' </summary>
    Private Class WindowInfo_WNPE416
        Public oWindow As AWindow
        Public sBasePType As String

        ''' <summary>
        ''' Each CFNotSet_ flag starts True while its CF_ partner starts at the Boolean default,
        ''' False; this class sets neither afterwards.
        ''' </summary>
        Public CFNotSet_AcI755Cpto As Boolean = True
        Public CF_AcI755Cpto As Boolean
        Public CFNotSet_AcI755CDNO As Boolean = True
        Public CF_AcI755CDNO As Boolean


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' ToString turns the base product type into text, so later checks compare strings;
            ' with oWindow Nothing, sBasePType stays Nothing rather than an empty string.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus the current answer to Operating Panel (Exterior View) in the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNPE398
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        'Group_UnitType
        Public Group1_UnitType As QuestionGroup

        'Operating Panel (Exterior View)
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' The group key is "Unit Type" with a space, and the question key includes the
        ''' parentheses; both must match the window's names exactly for the direct lookup to hit.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                ' The parent fallback uses the same two keys, so a miss on both windows leaves the
                ' answer Nothing.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", parentGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPE398: series ID and the Operating Panel (Exterior
    ''' View) answer.
    ''' </summary>
    Private Class WindowInfo_WNPE399
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        'Group_UnitType
        Public Group1_UnitType As QuestionGroup

        'Operating Panel (Exterior View)
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Direct lookup in Unit Type, parent fallback only while the question is Nothing, then the
        ''' answer's backend name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", parentGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPE398, kept as a separate class.
    ''' </summary>
    Private Class WindowInfo_WNPE401
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        'Group_UnitType
        Public Group1_UnitType As QuestionGroup

        'Operating Panel (Exterior View)
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves Operating Panel (Exterior View) on this window or, failing that, on its parent
        ''' before reading the answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", parentGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Series-only snapshot, built like WindowInfo_WNPE395.
    ''' </summary>
    Private Class WindowInfo_WNPE403
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus the Complete Door answer, resolved as in WindowInfo_WNPE414.
    ''' </summary>
    Private Class WindowInfo_WNPE411
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        'Group_Frame
        Public Group1_Frame As QuestionGroup

        'Complete Door
        Public Q2_Frame_CompleteDoor As Question
        Public QV2_Frame_CompleteDoorAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Frame group on this window first, parent window second; the answer is copied only if one
        ''' of them produced the question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", parentGroup, Q2_Frame_CompleteDoor)
            End If
            If Not Q2_Frame_CompleteDoor Is Nothing Then QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Series-only snapshot, built like WindowInfo_WNPE395.
    ''' </summary>
    Private Class WindowInfo_WNPE412
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Answer snapshot with no series field; it pairs a CFNotSet_/CF_ flag with the Polyflex Strip
    ''' answer from the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNPE388
        Public oWindow As AWindow

        'ICAP499
        Public CFNotSet_ICAP499 As Boolean = True
        Public CF_ICAP499 As Boolean

        'Group_Frame
        Public Group1_Frame As QuestionGroup

        'Poly-flex Strip
        Public Q2_Frame_PolyflexStrip As Question
        Public QV2_Frame_PolyflexStripAnswer As String


        ''' <summary>
        ''' Uses the key "Polyflex Strip" without the hyphen shown in the field comment, and the
        ''' same key in the parent fallback; changing either spelling alone would make the direct
        ''' and fallback lookups disagree.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_PolyflexStrip = Group1_Frame.Questions("Polyflex Strip")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", parentGroup, Q2_Frame_PolyflexStrip)
            End If
            If Not Q2_Frame_PolyflexStrip Is Nothing Then QV2_Frame_PolyflexStripAnswer = Q2_Frame_PolyflexStrip.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Only InitQuestions1 runs, since this class copies no series or product type value.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same layout as WindowInfo_WNPE388, with its own flag pair for ICAP500.
    ''' </summary>
    Private Class WindowInfo_WNPE389
        Public oWindow As AWindow

        'ICAP500
        Public CFNotSet_ICAP500 As Boolean = True
        Public CF_ICAP500 As Boolean

        'Group_Frame
        Public Group1_Frame As QuestionGroup

        'Poly-flex Strip
        Public Q2_Frame_PolyflexStrip As Question
        Public QV2_Frame_PolyflexStripAnswer As String


        ''' <summary>
        ''' Direct Frame-group lookup of Polyflex Strip, parent fallback while it is still Nothing,
        ''' then the answer's backend name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_PolyflexStrip = Group1_Frame.Questions("Polyflex Strip")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", parentGroup, Q2_Frame_PolyflexStrip)
            End If
            If Not Q2_Frame_PolyflexStrip Is Nothing Then QV2_Frame_PolyflexStripAnswer = Q2_Frame_PolyflexStrip.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the window's product type plus two Frame-group answers, Transom Frame Material
    ''' and Polyflex Strip.
    ''' </summary>
    Private Class WindowInfo_WNPE385
        Public oWindow As AWindow
        ''' <summary>
        ''' Initialising with Nothing gives the type's default value, which is what remains when
        ''' oWindow is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        'Group_Frame
        Public Group1_Frame As QuestionGroup

        'Transom Frame Material
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        'Poly-flex Strip
        Public Q3_Frame_PolyflexStrip As Question
        Public QV3_Frame_PolyflexStripAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Both questions come from one Frame group lookup; each one falls back to the parent on
        ''' its own and gets its answer read on its own, so one can be found while the other stays
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                ' Both questions are searched only when the Frame group exists; if it is missing,
                ' both go to the parent fallback.
                Q3_Frame_PolyflexStrip = Group1_Frame.Questions("Polyflex Strip")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' One parentGroup variable serves both FindQuestion calls below, so whatever the
                ' first call leaves in it is what the second call receives.
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", parentGroup, Q2_Frame_TransomFrameMaterial)
                ' Runs whether or not the first fallback found its question, because the two
                ' checks are independent.
                If Q3_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", parentGroup, Q3_Frame_PolyflexStrip)
            End If
            ' If the transom question resolves but Polyflex Strip does not, only QV2 is filled and
            ' QV3 stays Nothing.
            If Not Q2_Frame_TransomFrameMaterial Is Nothing Then QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            If Not Q3_Frame_PolyflexStrip Is Nothing Then QV3_Frame_PolyflexStripAnswer = Q3_Frame_PolyflexStrip.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Answer snapshot for the Edge Cap and 18" lock block question in the Door Panel group, with
    ''' one CFNotSet_/CF_ flag pair.
    ''' </summary>
    Private Class WindowInfo_WNPE391
        Public oWindow As AWindow

        'AcI621Cdr
        Public CFNotSet_AcI621Cdr As Boolean = True
        Public CF_AcI621Cdr As Boolean

        'Group_DoorPanel
        Public Group1_DoorPanel As QuestionGroup

        'Edge Cap and 18" lock block
        Public Q2_DoorPanel_EdgeCapand18lockblock As Question
        Public QV2_DoorPanel_EdgeCapand18lockblockAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' In a Visual Basic string a doubled quote stands for one quote character, so the
                ' key looked up is Edge Cap and 18" lock block with a single inch mark.
                Q2_DoorPanel_EdgeCapand18lockblock = Group1_DoorPanel.Questions("Edge Cap and 18"" lock block")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                ' The parent fallback uses the same escaped key, so both lookups look for the same
                ' text.
                If Q2_DoorPanel_EdgeCapand18lockblock Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", parentGroup, Q2_DoorPanel_EdgeCapand18lockblock)
            End If
            If Not Q2_DoorPanel_EdgeCapand18lockblock Is Nothing Then QV2_DoorPanel_EdgeCapand18lockblockAnswer = Q2_DoorPanel_EdgeCapand18lockblock.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPE398: series ID and the Operating Panel (Exterior
    ''' View) answer.
    ''' </summary>
    Private Class WindowInfo_WNPE396
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer

        'Group_UnitType
        Public Group1_UnitType As QuestionGroup

        'Operating Panel (Exterior View)
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Unit Type group on this window first, parent window second, then the answer's backend
        ''' name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", parentGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPE398, kept as a separate class.
    ''' </summary>
    Private Class WindowInfo_WNPE397
        'Series
        Public oWindow As AWindow
        Public iSeriesID As Integer


        'Group_UnitType
        Public Group1_UnitType As QuestionGroup

        'Operating Panel (Exterior View)
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves Operating Panel (Exterior View) locally or on the parent, leaving the answer
        ''' Nothing if neither has it.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", parentGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPE374
        ''' <summary>
        ''' The window reference has to be set before InitQuestions1 runs, because the method exits
        ''' early when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow

        'Group_UnitType
        Public Group1_UnitType As QuestionGroup

        'Mulling Construction Method
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        'Group_Frame
        Public Group3_Frame As QuestionGroup

        'Prep Brickmould for Storm Door
        Public Q4_Frame_PrepBrickmouldforStormDoor As Question
        Public QV4_Frame_PrepBrickmouldforStormDoorAnswer As String

        'Brickmould or Nail Fin
        Public Q5_Frame_BrickmouldorNailFin As Question
        Public QV5_Frame_BrickmouldorNailFinAnswer As String


        ''' <summary>
        ''' Resolves Mulling Construction Method from the Unit Type group, with the usual parent
        ''' fallback; this method doesn't touch the Frame-group fields declared above.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim parentGroup As QuestionGroup = Nothing
                ' Searched on the parent only when the local Unit Type group lacked the question
                ' or was missing entirely.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", parentGroup, Q2_UnitType_MullingConstructionMethod)
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
        End Sub

    End Class


End Class
