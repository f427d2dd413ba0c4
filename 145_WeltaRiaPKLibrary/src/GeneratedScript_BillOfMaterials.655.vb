' Holds a set of nested snapshot classes, each taking one window or grille app and copying
' selected values from it into public fields when constructed. Every constructor stores its input
' first and then runs its Init methods. Each Init method returns at once when that input is
' Nothing, so a missing window leaves all fields at their declared defaults. Question lookups try
' the window's own group and question by name first, and fall back to the parent window's
' FindQuestion with the same two names. The answer's backend name is copied into a QV string, so
' callers compare plain text instead of walking question groups again.
Imports WeltaRia
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials

#Region "Precalculate Windows variables in class"

    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Partial Private Class WindowInfo_WNAIE208

        ''' <summary>
        ''' Keeps its declared value of 0 until InitOtherFields copies the window's product type
        ''' into it.
        ''' </summary>
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Each CFNotSet flag starts True, and none of the methods in this file sets any of them
        ''' False, so they stay True unless a holder of the instance changes them.
        ''' </summary>
        Public CFNotSet_A11I519Crt As Boolean = True
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CFNotSet_A11I519Clt As Boolean = True
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CFNotSet_A11I520Clt As Boolean = True
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CFNotSet_A11I521Clt As Boolean = True
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CFNotSet_A11I522Clt As Boolean = True
        Public CFNotSet_AcI532Cstkw As Boolean = True
        Public CFNotSet_AcI532Cwstk As Boolean = True

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window before anything else, then runs InitOtherFields and then
            ' InitQuestions1, the same order the fuller snapshot classes below use.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class 'End of WindowInfo_WNAIE208 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE472

        ''' <summary>
        ''' The only input for every Init method in this class; if it is Nothing, all other fields
        ''' keep their declared defaults.
        ''' </summary>
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Read once during construction from the question's CurrentAnswerBackendName and never
        ''' refreshed. It stays Nothing when neither the window nor its parent supplied the
        ''' question.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Converts the window's ProductType to the ProductTypes type. When the window is
            ' missing this step is skipped and iPType stays 0.
            iPType = CType(oWindow.ProductType, ProductTypes)

        End Sub 'InitOtherFields
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' The group is looked up by its display name on this window only. Group1_DoorPanel
            ' records this local result even when the question is later found through the parent,
            ' so a Nothing group does not mean the question is missing.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                ' The question is read from the local group only when that group exists; otherwise
                ' Q2 stays Nothing and the parent fallback below decides.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            ' The parent is asked only when a parent exists and the local lookup gave no question.
            ' When the local lookup succeeds, the parent is never consulted, even if it has the
            ' same question.
            If oWindow.ParentWindow IsNot Nothing Then
                ' child is a throwaway local handed to FindQuestion. It is never copied into a
                ' field, so no group field shows where a parent-found question came from.
                Dim child As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", child, Q2_DoorPanel_DoorGlassFamily)
            End If
            ' Runs after both lookups, so the answer comes from whichever source supplied the
            ' question. For example, if this window has no Door Panel group but its parent does,
            ' the parent's question still sets QV2.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' The same local-then-parent pattern as InitQuestions1, applied to the Sidelite Panel
            ' group. It writes only the Group3, Q4 and QV4 fields.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' The group and question names passed here must match the local lookup above. If
                ' only one of them is renamed, the local and parent lookups will look for
                ' different questions.
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", child, Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            ' Unit Type lookup for the direct-set sidelite question. Like the other two, it leaves
            ' its fields at Nothing when the window is missing.
            Group5_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group5_UnitType IsNot Nothing Then
                Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", child, Q6_UnitType_DirectSetSideliteOptions)
            End If
            If Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions3

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow has to be assigned first because every Init method returns early on Nothing.
            ' The three InitQuestions calls write separate fields, so their order does not change
            ' any result.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

        End Sub

    End Class 'End of WindowInfo_WNAIE472 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE582

        ''' <summary>
        ''' Unlike the glass-family snapshot above, this class has no product type field and no
        ''' InitOtherFields. It holds only the door and sidelite sweep questions.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SweepIncluded As Question
        Public QV2_DoorPanel_SweepIncludedAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteSweepIncluded As Question
        Public QV4_SidelitePanel_SideliteSweepIncludedAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' The door panel group is taken from this window alone. The parent is asked only for
            ' the question, never to fill Group1_DoorPanel.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SweepIncluded = Group1_DoorPanel.Questions("Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' A Sweep Included question missing locally is retried on the parent with the same
                ' group and question names. This lets a child window that lacks the group still
                ' get an answer.
                If Q2_DoorPanel_SweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Door Panel", "Sweep Included", child, Q2_DoorPanel_SweepIncluded)
            End If
            If Q2_DoorPanel_SweepIncluded IsNot Nothing Then
                QV2_DoorPanel_SweepIncludedAnswer = Q2_DoorPanel_SweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteSweepIncluded = Group3_SidelitePanel.Questions("Sidelite Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' The sidelite fallback uses the "Sidelite Sweep Included" name, not "Sweep
                ' Included". The two panels are looked up under different question names.
                If Q4_SidelitePanel_SideliteSweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Sweep Included", child, Q4_SidelitePanel_SideliteSweepIncluded)
            End If
            If Q4_SidelitePanel_SideliteSweepIncluded IsNot Nothing Then
                QV4_SidelitePanel_SideliteSweepIncludedAnswer = Q4_SidelitePanel_SideliteSweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Runs the door panel lookup before the sidelite lookup. With a Nothing window, all
            ' six question-related fields stay Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class 'End of WindowInfo_WNAIE582 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE581

        ''' <summary>
        ''' Same fields and lookups as the other sweep snapshots. These four classes share no code,
        ''' so a change to a group or question name must be made in each one separately.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SweepIncluded As Question
        Public QV2_DoorPanel_SweepIncludedAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteSweepIncluded As Question
        Public QV4_SidelitePanel_SideliteSweepIncludedAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SweepIncluded = Group1_DoorPanel.Questions("Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' Parent fallback for the door sweep question. It is skipped entirely when the
                ' window has no parent, which leaves Q2 as whatever the local lookup found.
                If Q2_DoorPanel_SweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Door Panel", "Sweep Included", child, Q2_DoorPanel_SweepIncluded)
            End If
            If Q2_DoorPanel_SweepIncluded IsNot Nothing Then
                QV2_DoorPanel_SweepIncludedAnswer = Q2_DoorPanel_SweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteSweepIncluded = Group3_SidelitePanel.Questions("Sidelite Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' If neither this window nor its parent has the sidelite sweep question, the QV4
                ' assignment below is skipped and the answer stays Nothing.
                If Q4_SidelitePanel_SideliteSweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Sweep Included", child, Q4_SidelitePanel_SideliteSweepIncluded)
            End If
            If Q4_SidelitePanel_SideliteSweepIncluded IsNot Nothing Then
                QV4_SidelitePanel_SideliteSweepIncludedAnswer = Q4_SidelitePanel_SideliteSweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class 'End of WindowInfo_WNAIE581 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE583

        ''' <summary>
        ''' Another copy of the sweep snapshot. Its fields and lookups match the classes above line
        ''' for line.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SweepIncluded As Question
        Public QV2_DoorPanel_SweepIncludedAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteSweepIncluded As Question
        Public QV4_SidelitePanel_SideliteSweepIncludedAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SweepIncluded = Group1_DoorPanel.Questions("Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' Only a missing question triggers the parent call. A present question with an
                ' empty answer does not trigger a second lookup.
                If Q2_DoorPanel_SweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Door Panel", "Sweep Included", child, Q2_DoorPanel_SweepIncluded)
            End If
            If Q2_DoorPanel_SweepIncluded IsNot Nothing Then
                QV2_DoorPanel_SweepIncludedAnswer = Q2_DoorPanel_SweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteSweepIncluded = Group3_SidelitePanel.Questions("Sidelite Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteSweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Sweep Included", child, Q4_SidelitePanel_SideliteSweepIncluded)
            End If
            If Q4_SidelitePanel_SideliteSweepIncluded IsNot Nothing Then
                QV4_SidelitePanel_SideliteSweepIncludedAnswer = Q4_SidelitePanel_SideliteSweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class 'End of WindowInfo_WNAIE583 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE580

        ''' <summary>
        ''' A further copy of the sweep snapshot, again with the door lookup done before the
        ''' sidelite lookup in its constructor.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SweepIncluded As Question
        Public QV2_DoorPanel_SweepIncludedAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteSweepIncluded As Question
        Public QV4_SidelitePanel_SideliteSweepIncludedAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SweepIncluded = Group1_DoorPanel.Questions("Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                If Q2_DoorPanel_SweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Door Panel", "Sweep Included", child, Q2_DoorPanel_SweepIncluded)
            End If
            If Q2_DoorPanel_SweepIncluded IsNot Nothing Then
                QV2_DoorPanel_SweepIncludedAnswer = Q2_DoorPanel_SweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteSweepIncluded = Group3_SidelitePanel.Questions("Sidelite Sweep Included")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' The same parent fallback as the other sweep classes, repeated here because each
                ' class holds its own fields.
                If Q4_SidelitePanel_SideliteSweepIncluded Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Sweep Included", child, Q4_SidelitePanel_SideliteSweepIncluded)
            End If
            If Q4_SidelitePanel_SideliteSweepIncluded IsNot Nothing Then
                QV4_SidelitePanel_SideliteSweepIncludedAnswer = Q4_SidelitePanel_SideliteSweepIncluded.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class 'End of WindowInfo_WNAIE580 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE44

        ''' <summary>
        ''' Holds no questions, only scalar properties copied from the window once at construction.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0
        Public sPType As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Series ID and product type are copied together so they describe the window at the
            ' same moment. They stay 0 and Nothing when the window is missing.
            iSeriesID = oWindow.SeriesID
            iPType = CType(oWindow.ProductType, ProductTypes)
            ' sPType is the ToString text of the same ProductType value that iPType holds
            ' converted, which gives callers both a typed form and a text form.
            sPType = oWindow.ProductType.ToString

        End Sub 'InitOtherFields

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

        End Sub

    End Class 'End of WindowInfo_WNAIE44 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE489

        Public oWindow As AWindow
        ''' <summary>
        ''' Each CF value is paired with a CFNotSet flag that starts True, while the CF value starts
        ''' False. This class never changes either one, so a False CF here is only the default while
        ''' its flag is still True.
        ''' </summary>
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Frame group lookup on this window. Group1_Frame stays Nothing if the window lacks
            ' the group, even when the parent later supplies the question.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' Falls back to the parent for Interior Frame Material only when a parent exists
                ' and no local question was found.
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", child, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The constructor runs a single question lookup and leaves the three CF pairs at their
            ' declared values.
            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class 'End of WindowInfo_WNAIE489 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE960

        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_TemplateRequired As Question
        Public QV2_UnitType_TemplateRequiredAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Unit Type group lookup on this window. It is the only group this class reads.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_TemplateRequired = Group1_UnitType.Questions("Template Required")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' Asks the parent for Template Required only when the window has a parent and the
                ' local lookup found nothing.
                If Q2_UnitType_TemplateRequired Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", child, Q2_UnitType_TemplateRequired)
            End If
            If Q2_UnitType_TemplateRequired IsNot Nothing Then
                QV2_UnitType_TemplateRequiredAnswer = Q2_UnitType_TemplateRequired.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class 'End of WindowInfo_WNAIE960 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE692

        Public oWindow As AWindow
        Public sPType As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Keeps only the ToString text of ProductType. Unlike WNAIE44, this class has no typed
            ' iPType and no series ID.
            sPType = oWindow.ProductType.ToString

        End Sub 'InitOtherFields

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

        End Sub

    End Class 'End of WindowInfo_WNAIE692 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE693

        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Frame group lookup that feeds the Sill Type question. This shares the "Frame" group
            ' name used by WNAIE489, but reads a different question.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' Parent fallback for Sill Type. When it also fails, QV2_Frame_SillTypeAnswer
                ' stays Nothing.
                If Q2_Frame_SillType Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", child, Q2_Frame_SillType)
            End If
            If Q2_Frame_SillType IsNot Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class 'End of WindowInfo_WNAIE693 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE587

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Copies the series ID and the typed product type together. Both keep their defaults
            ' of 0 when the window is missing.
            iSeriesID = oWindow.SeriesID
            iPType = CType(oWindow.ProductType, ProductTypes)

        End Sub 'InitOtherFields
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Door Panel group lookup, identical to the one in WNAIE472. This class adds a series
            ' ID but drops the Unit Type question.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", child, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' The sidelite lookup is independent of the door lookup. A missing door panel does not
            ' stop the sidelite question from being found.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", child, Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions2

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Runs InitOtherFields and then the two question lookups. Each step checks oWindow on
            ' its own, so none depends on another having succeeded.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class 'End of WindowInfo_WNAIE587 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE995

        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts True while CF_DoesAssemblyNameContainInteriorRow starts False. Nothing in this
        ''' class changes either value.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Only the series ID is copied here; this class keeps no product type.
            iSeriesID = oWindow.SeriesID

        End Sub 'InitOtherFields
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Glass group lookup for Glazing Method. It follows the same local-first rule as every
            ' other question in this file.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                ' The parent is consulted only when a parent exists and the local Glass group did
                ' not yield the question.
                If Q2_Glass_GlazingMethod Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", child, Q2_Glass_GlazingMethod)
            End If
            If Q2_Glass_GlazingMethod IsNot Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Fills the series ID before the Glazing Method lookup. The two steps write separate
            ' fields, so their order does not affect either result.
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class 'End of WindowInfo_WNAIE995 class
    'This class is generated from the methods called on GrilleApp items in the grille.  It is used for static rule verification
    Private Class GrilleAppInfo_WNAIE995

        ''' <summary>
        ''' The grille app this snapshot reads from. A Nothing value leaves iGAI at 0.
        ''' </summary>
        Public ga As AGrilleApp
        Public iGAI As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            ' Copies ga.GAI once during construction. Later changes to the grille app are not
            ' reflected in iGAI.
            iGAI = ga.GAI

        End Sub 'InitOtherFields

        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' Stores the grille app before calling InitOtherFields, because that method returns
            ' early when ga is Nothing.
            Me.ga = ga
            InitOtherFields()

        End Sub

    End Class 'End of GrilleAppInfo_WNAIE995 class
    'This class is generated with values from its PKProductTypesToPrecalculateWindows field
    Private Class WindowInfo_WNAIE996

        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The same flag pair as WindowInfo_WNAIE995, with the flag True and the value False, and
        ''' nothing here changes them.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Same series ID copy as WNAIE995. The two classes hold identical fields and lookups
            ' but are separate types.
            iSeriesID = oWindow.SeriesID

        End Sub 'InitOtherFields
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Glass group lookup. Group1_Glass reflects only this window, even if the parent later
            ' supplies Glazing Method.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim child As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", child, Q2_Glass_GlazingMethod)
            End If
            If Q2_Glass_GlazingMethod IsNot Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub 'InitQuestions1

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window first, then fills the series ID and then the Glazing Method
            ' answer.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class 'End of WindowInfo_WNAIE996 class
    'This class is generated from the methods called on GrilleApp items in the grille.  It is used for static rule verification
    Partial Private Class GrilleAppInfo_WNAIE996

        ''' <summary>
        ''' The grille app read by InitOtherFields. The method returns at once when this is Nothing.
        ''' </summary>
        Public ga As AGrilleApp
        Public iGAI As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            ' InitOtherFields is private, so it runs only when code inside this class calls it.
            ' Until then, and whenever ga is Nothing, iGAI stays 0.
            iGAI = ga.GAI

        End Sub 'InitOtherFields

    End Class 'End of GrilleAppInfo_WNAIE996 class

#End Region

End Class
