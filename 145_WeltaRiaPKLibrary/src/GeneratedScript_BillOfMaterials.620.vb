' Nested per-window snapshot classes take an AWindow and capture a few window properties, such as
' product type, configuration or series ID. They also locate specific configuration questions and
' copy each one's current backend answer name into plain public fields, so the enclosing
' bill-of-materials code can read them directly. Each constructor stores the window first and then
' runs its init methods. Every init method returns at once when the window is Nothing, which
' leaves all fields at their defaults. A question is looked up first in the window's own question
' group by name. Only when that yields nothing and the window has a parent is the parent's
' FindQuestion asked with the same group and question names.
Imports System.Math
Imports WeltaRia.PKLibrary.ObjectPool

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Info Classes "

    ''' <summary>
    ''' Snapshot for a window that needs two questions from two different groups: Slab Material
    ''' under Unit Type and Staining mode under Color / Finish. Each is resolved by its own init
    ''' method, so a missing Unit Type group does not stop the Color / Finish question from being
    ''' found.
    ''' </summary>
    Private Class WindowInfo_WNAE162
        ''' <summary>
        ''' Window this snapshot was built from. The constructor assigns it before any init method
        ''' runs, because each init method exits early when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        '//Q:UNIT TYPE (QuestionGroup):
        Public Group1_UnitType As QuestionGroup
        '//Q:Slab Material (Question):
        Public Q2_UnitType_SlabMaterial As Question
        ''' <summary>
        ''' Backend name of the slab material answer, copied once at construction. It stays Nothing
        ''' when the question was found neither on the window nor through its parent, so Nothing
        ''' here means the question could not be located.
        ''' </summary>
        Public QV2_UnitType_SlabMaterialAnswer As String
        '//Q:COLOR / FINISH (QuestionGroup):
        Public Group3_ColorFinish As QuestionGroup
        '//Q:Staining mode (Question):
        Public Q4_ColorFinish_Stainingmode As Question
        ''' <summary>
        ''' This is a string copy, so a later change of answer on the Question is seen only by
        ''' reading Q4_ColorFinish_Stainingmode again, not through this field.
        ''' </summary>
        Public QV4_ColorFinish_StainingmodeAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' With no window there is nothing to look up, so the group, the question and the
            ' answer string all stay Nothing.
            If oWindow Is Nothing Then Exit Sub
            '//Q:UNIT TYPE (QuestionGroup):
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            '//Q:Slab Material (Question):
            If (Not Group1_UnitType Is Nothing) Then
                ' The question lookup runs only when the group lookup gave a group. Otherwise the
                ' question stays Nothing and the parent fallback below gets its chance.
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
            End If
            ' The fallback needs a parent window. Inside it, the parent is asked only when the
            ' local lookup produced no question, so a question present on the window itself always
            ' takes precedence over the parent's.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' A fresh local is passed as the group argument. Whatever FindQuestion does with
                ' it, Group1_UnitType keeps the result of this window's own lookup.
                Dim g As QuestionGroup = Nothing
                ' Example: the window's Unit Type group has no Slab Material question but the
                ' parent's does. Q2 is Nothing after the local lookup, FindQuestion receives
                ' ("Unit Type", "Slab Material") together with the field, and the check below
                ' reads whatever the field holds afterwards.
                If Q2_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", g, Q2_UnitType_SlabMaterial)
            End If
            ' Reached whether or not a parent exists. The guard leaves the answer at Nothing
            ' instead of reading from a question that was never found.
            If (Not Q2_UnitType_SlabMaterial Is Nothing) Then
                QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            ' Runs the same three-step lookup as InitQuestions1 for the Color / Finish group. It
            ' shares no fields with InitQuestions1, so neither depends on the other having run
            ' first.
            If oWindow Is Nothing Then Exit Sub
            '//Q:COLOR / FINISH (QuestionGroup):
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            '//Q:Staining mode (Question):
            If (Not Group3_ColorFinish Is Nothing) Then
                ' Skipped when the window has no Color / Finish group. Q4 then stays Nothing until
                ' the parent fallback.
                Q4_ColorFinish_Stainingmode = Group3_ColorFinish.Questions("Staining mode")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The parent is asked with the same group and question names used locally, so both
                ' levels must use identical naming for the fallback to match.
                If Q4_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", g, Q4_ColorFinish_Stainingmode)
            End If
            If (Not Q4_ColorFinish_Stainingmode Is Nothing) Then
                ' Copied only when a question was obtained from either source. Otherwise QV4 keeps
                ' its default of Nothing.
                QV4_ColorFinish_StainingmodeAnswer = Q4_ColorFinish_Stainingmode.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot that records the window's product configuration together with the Mulling
    ''' Construction Method question from the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNAE164
        ''' <summary>
        ''' Source window for the snapshot. It is set before InitOtherFields and InitQuestions1 run,
        ''' since both return early when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        '//Product Configuration ID (ProductConfigurations):
        Public iPConf As ProductConfigurations = ProductConfigurations.Unknown
        '//Q:UNIT TYPE (QuestionGroup):
        Public Group1_UnitType As QuestionGroup
        '//Q:Mulling Construction Method (Question):
        Public Q2_UnitType_MullingConstructionMethod As Question
        ''' <summary>
        ''' Holds the backend answer name read at construction. It is Nothing when the question was
        ''' found neither locally nor through the parent.
        ''' </summary>
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' Without a window, iPConf keeps its initializer value, ProductConfigurations.Unknown.
        	If oWindow Is Nothing Then Exit Sub
        	'//Product Configuration ID (ProductConfigurations):
        	iPConf = oWindow.ProductConfiguration
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' The question lookup is independent of InitOtherFields. The constructor's call order
            ' between the two matters only for readability, not for the results.
            If oWindow Is Nothing Then Exit Sub
            '//Q:UNIT TYPE (QuestionGroup):
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            '//Q:Mulling Construction Method (Question):
            If (Not Group1_UnitType Is Nothing) Then
                ' Runs only if the Unit Type group lookup produced a group.
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The parent fallback triggers only when the local lookup left the question at
                ' Nothing and a parent window exists.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", g, Q2_UnitType_MullingConstructionMethod)
            End If
            If (Not Q2_UnitType_MullingConstructionMethod Is Nothing) Then
                ' Read once here. Later answer changes must be read through
                ' Q2_UnitType_MullingConstructionMethod.
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' Assigning oWindow first is required, because both init methods read it.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot for a single question named Unit Type that sits in a group also named Unit Type.
    ''' The same pair of names goes to the parent's FindQuestion. WindowInfo_WNAE126, WNAE128 and
    ''' WNAE129 have exactly this shape.
    ''' </summary>
    Private Class WindowInfo_WNAE127
        Public oWindow As AWindow
        '//Q:UNIT TYPE (QuestionGroup):
        Public Group1_UnitType As QuestionGroup
        '//Q:Unit Type (Question):
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' An absent window leaves Group1_UnitType, Q2_UnitType_UnitType and the answer string
            ' at Nothing.
            If oWindow Is Nothing Then Exit Sub
            '//Q:UNIT TYPE (QuestionGroup):
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            '//Q:Unit Type (Question):
            If (Not Group1_UnitType Is Nothing) Then
                ' The indexer is only reached when a group was returned, which avoids
                ' dereferencing Nothing.
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Example: the window has no Unit Type group at all. Group1_UnitType is Nothing,
                ' the question lookup is skipped, and the parent is asked for ("Unit Type", "Unit
                ' Type").
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", g, Q2_UnitType_UnitType)
            End If
            If (Not Q2_UnitType_UnitType Is Nothing) Then
                ' The answer string stays Nothing when no question could be located on either
                ' level.
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' The window is stored before InitQuestions1, which exits at once if it is Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot holding the window's series ID and the Glazing Method question from the Glass
    ''' group. WindowInfo_WNAE131 and WNAE132 are built the same way.
    ''' </summary>
    Private Class WindowInfo_WNAE130
        ''' <summary>
        ''' Source window; both init methods depend on it being assigned before they run.
        ''' </summary>
        Public oWindow As AWindow
        '//Series ID (Int32):
        Public iSeriesID As Int32
        '//Q:Glass (QuestionGroup):
        Public Group1_Glass As QuestionGroup
        '//Q:Glazing Method (Question):
        Public Q2_Glass_GlazingMethod As Question
        ''' <summary>
        ''' Backend name of the glazing method answer at construction time, or Nothing if no
        ''' question was found.
        ''' </summary>
        Public QV2_Glass_GlazingMethodAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' iSeriesID has no initializer, so with no window it keeps the Int32 default of 0.
        	If oWindow Is Nothing Then Exit Sub
        	'//Series ID (Int32):
        	iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' When the window is Nothing, the Glass group, the question and the answer all remain
            ' Nothing.
            If oWindow Is Nothing Then Exit Sub
            '//Q:Glass (QuestionGroup):
            Group1_Glass = oWindow.QuestionGroups("Glass")
            '//Q:Glazing Method (Question):
            If (Not Group1_Glass Is Nothing) Then
                ' Only attempted when the window returned a Glass group.
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The parent is consulted only when the window's own Glass group gave no Glazing
                ' Method question.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If (Not Q2_Glass_GlazingMethod Is Nothing) Then
                ' The copy is guarded so that a missing question leaves the answer at Nothing
                ' instead of failing.
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' InitOtherFields and InitQuestions1 touch disjoint fields. Their order here changes
            ' no result, but oWindow must be set before either runs.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same single Unit Type lookup as WindowInfo_WNAE127, including the parent fallback by group
    ''' and question name.
    ''' </summary>
    Private Class WindowInfo_WNAE128
        Public oWindow As AWindow
        '//Q:UNIT TYPE (QuestionGroup):
        Public Group1_UnitType As QuestionGroup
        '//Q:Unit Type (Question):
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' No window means no lookup, and every field stays at its default.
            If oWindow Is Nothing Then Exit Sub
            '//Q:UNIT TYPE (QuestionGroup):
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            '//Q:Unit Type (Question):
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Asks the parent only if the local group lookup, or the question lookup inside
                ' it, gave nothing.
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", g, Q2_UnitType_UnitType)
            End If
            If (Not Q2_UnitType_UnitType Is Nothing) Then
                ' Snapshot of the answer; the Question handle above is also kept for later reads.
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' The window must be stored first, because InitQuestions1 reads it.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus Glazing Method snapshot, identical in flow to WindowInfo_WNAE130.
    ''' </summary>
    Private Class WindowInfo_WNAE131
        Public oWindow As AWindow
        '//Series ID (Int32):
        Public iSeriesID As Int32
        '//Q:Glass (QuestionGroup):
        Public Group1_Glass As QuestionGroup
        '//Q:Glazing Method (Question):
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' If the window is Nothing, iSeriesID stays 0.
        	If oWindow Is Nothing Then Exit Sub
        	'//Series ID (Int32):
        	iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            '//Q:Glass (QuestionGroup):
            Group1_Glass = oWindow.QuestionGroups("Glass")
            '//Q:Glazing Method (Question):
            If (Not Group1_Glass Is Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Fallback to the parent with the names ("Glass", "Glazing Method") when the local
                ' search found nothing.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If (Not Q2_Glass_GlazingMethod Is Nothing) Then
                ' Nothing remains in the answer when neither source yielded a question.
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            Me.oWindow = oWindow
            ' Other fields are read first, then the question. The two steps share no state.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Single Unit Type question snapshot with the same lookup order: own group first, then the
    ''' parent.
    ''' </summary>
    Private Class WindowInfo_WNAE129
        Public oWindow As AWindow
        '//Q:UNIT TYPE (QuestionGroup):
        Public Group1_UnitType As QuestionGroup
        '//Q:Unit Type (Question):
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Early exit leaves all lookup fields at Nothing.
            If oWindow Is Nothing Then Exit Sub
            '//Q:UNIT TYPE (QuestionGroup):
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            '//Q:Unit Type (Question):
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The parent is reached only with a non-Nothing ParentWindow and an unresolved
                ' question.
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", g, Q2_UnitType_UnitType)
            End If
            If (Not Q2_UnitType_UnitType Is Nothing) Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            Me.oWindow = oWindow
            ' InitQuestions1 depends on oWindow having been assigned on the line above.
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID and Glazing Method snapshot. Its flow matches WindowInfo_WNAE130 and WNAE131.
    ''' </summary>
    Private Class WindowInfo_WNAE132
        Public oWindow As AWindow
        '//Series ID (Int32):
        Public iSeriesID As Int32
        '//Q:Glass (QuestionGroup):
        Public Group1_Glass As QuestionGroup
        '//Q:Glazing Method (Question):
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' A Nothing window keeps iSeriesID at 0.
        	If oWindow Is Nothing Then Exit Sub
        	'//Series ID (Int32):
        	iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            '//Q:Glass (QuestionGroup):
            Group1_Glass = oWindow.QuestionGroups("Glass")
            '//Q:Glazing Method (Question):
            If (Not Group1_Glass Is Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Uses the parent's FindQuestion only when the window's own Glass group did not
                ' supply the question.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If (Not Q2_Glass_GlazingMethod Is Nothing) Then
                ' Reads the backend answer name once. Later changes are not reflected in this
                ' string.
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Single Unit Type question snapshot, structured like WindowInfo_WNAE127.
    ''' </summary>
    Private Class WindowInfo_WNAE126
        Public oWindow As AWindow
        '//Q:UNIT TYPE (QuestionGroup):
        Public Group1_UnitType As QuestionGroup
        '//Q:Unit Type (Question):
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Without a window nothing is looked up, and the fields stay Nothing.
            If oWindow Is Nothing Then Exit Sub
            '//Q:UNIT TYPE (QuestionGroup):
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            '//Q:Unit Type (Question):
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The same name pair is used for the parent lookup as for the local one.
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", g, Q2_UnitType_UnitType)
            End If
            If (Not Q2_UnitType_UnitType Is Nothing) Then
                ' The answer is captured only for a question that was actually found.
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot recording the product type plus two questions: Steel Slab Style from Door Panel and
    ''' Steel Sidelite Style from Sidelite Panel. WindowInfo_WNAE150, WNAE154 and WNAE158 follow the
    ''' same pattern.
    ''' </summary>
    Private Class WindowInfo_WNAE146
        Public oWindow As AWindow
        '//Product Type ID (ProductTypes):
        Public iPType As ProductTypes = ProductTypes.Unknown
        '//Color Finish Flag (Boolean):
        Public CFNotSet_A11I596C4 As Boolean = True
        ''' <summary>
        ''' Starts False, while its companion CFNotSet_A11I596C4 starts True. Nothing in this class
        ''' assigns either one after construction.
        ''' </summary>
        Public CF_A11I596C4 As Boolean
        '//Q:DOOR PANEL (QuestionGroup):
        Public Group1_DoorPanel As QuestionGroup
        '//Q:Steel Slab Style (Question):
        Public Q2_DoorPanel_SteelSlabStyle As Question
        ''' <summary>
        ''' Backend name of the door slab answer, or Nothing when the question was found neither on
        ''' the window nor through its parent.
        ''' </summary>
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        '//Q:SIDELITE PANEL (QuestionGroup):
        Public Group3_SidelitePanel As QuestionGroup
        '//Q:Steel Sidelite Style (Question):
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        ''' <summary>
        ''' Independent of the door panel answer. A missing Door Panel group does not affect this
        ''' lookup, since InitQuestions2 runs on its own.
        ''' </summary>
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' With no window, iPType keeps its initializer, ProductTypes.Unknown.
        	If oWindow Is Nothing Then Exit Sub
        	'//Product Type ID (ProductTypes):
        	iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            '//Q:DOOR PANEL (QuestionGroup):
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            '//Q:Steel Slab Style (Question):
            If (Not Group1_DoorPanel Is Nothing) Then
                ' Only attempted when the window has a Door Panel group.
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Parent fallback with ("Door Panel", "Steel Slab Style") when the local search
                ' found no question.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", g, Q2_DoorPanel_SteelSlabStyle)
            End If
            If (Not Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            ' Same lookup steps as InitQuestions1, applied to the Sidelite Panel group. It shares
            ' no fields with it.
            If oWindow Is Nothing Then Exit Sub
            '//Q:SIDELITE PANEL (QuestionGroup):
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            '//Q:Steel Sidelite Style (Question):
            If (Not Group3_SidelitePanel Is Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Asks the parent for the sidelite question only when it is still unresolved and a
                ' parent exists.
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If (Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                ' A Nothing result here leaves the sidelite answer unset, independent of the slab
                ' result.
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' The window is stored first, then the product type and both question groups are read.
            ' Each init method would return early without the window.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same product type and two-panel snapshot as WindowInfo_WNAE146.
    ''' </summary>
    Private Class WindowInfo_WNAE150
        Public oWindow As AWindow
        '//Product Type ID (ProductTypes):
        Public iPType As ProductTypes = ProductTypes.Unknown
        '//Color Finish Flag (Boolean):
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        '//Q:DOOR PANEL (QuestionGroup):
        Public Group1_DoorPanel As QuestionGroup
        '//Q:Steel Slab Style (Question):
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        '//Q:SIDELITE PANEL (QuestionGroup):
        Public Group3_SidelitePanel As QuestionGroup
        '//Q:Steel Sidelite Style (Question):
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' ProductTypes.Unknown remains in iPType when no window is given.
        	If oWindow Is Nothing Then Exit Sub
        	'//Product Type ID (ProductTypes):
        	iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            '//Q:DOOR PANEL (QuestionGroup):
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            '//Q:Steel Slab Style (Question):
            If (Not Group1_DoorPanel Is Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Parent lookup only fires when Door Panel on this window gave no Steel Slab Style
                ' question.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", g, Q2_DoorPanel_SteelSlabStyle)
            End If
            If (Not Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            '//Q:SIDELITE PANEL (QuestionGroup):
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            '//Q:Steel Sidelite Style (Question):
            If (Not Group3_SidelitePanel Is Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The sidelite question falls back to the parent under the same condition as the
                ' slab question.
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If (Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' oWindow must be set before the three init calls, which each check it.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Product type and two-panel question snapshot built like WindowInfo_WNAE146.
    ''' </summary>
    Private Class WindowInfo_WNAE154
        Public oWindow As AWindow
        '//Product Type ID (ProductTypes):
        Public iPType As ProductTypes = ProductTypes.Unknown
        '//Color Finish Flag (Boolean):
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        '//Q:DOOR PANEL (QuestionGroup):
        Public Group1_DoorPanel As QuestionGroup
        '//Q:Steel Slab Style (Question):
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        '//Q:SIDELITE PANEL (QuestionGroup):
        Public Group3_SidelitePanel As QuestionGroup
        '//Q:Steel Sidelite Style (Question):
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' Leaves iPType at ProductTypes.Unknown when the window is Nothing.
        	If oWindow Is Nothing Then Exit Sub
        	'//Product Type ID (ProductTypes):
        	iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            '//Q:DOOR PANEL (QuestionGroup):
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            '//Q:Steel Slab Style (Question):
            If (Not Group1_DoorPanel Is Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The parent is consulted only for a question still Nothing after the local group
                ' search.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", g, Q2_DoorPanel_SteelSlabStyle)
            End If
            If (Not Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            '//Q:SIDELITE PANEL (QuestionGroup):
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            '//Q:Steel Sidelite Style (Question):
            If (Not Group3_SidelitePanel Is Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If (Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                ' The copy happens only for a located question; otherwise the field stays Nothing.
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' Assignment precedes the init calls because they all read oWindow.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Product type and two-panel question snapshot, identical in flow to WindowInfo_WNAE146.
    ''' </summary>
    Private Class WindowInfo_WNAE158
        Public oWindow As AWindow
        '//Product Type ID (ProductTypes):
        Public iPType As ProductTypes = ProductTypes.Unknown
        '//Color Finish Flag (Boolean):
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        '//Q:DOOR PANEL (QuestionGroup):
        Public Group1_DoorPanel As QuestionGroup
        '//Q:Steel Slab Style (Question):
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        '//Q:SIDELITE PANEL (QuestionGroup):
        Public Group3_SidelitePanel As QuestionGroup
        '//Q:Steel Sidelite Style (Question):
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' Without a window, iPType stays at its initializer.
        	If oWindow Is Nothing Then Exit Sub
        	'//Product Type ID (ProductTypes):
        	iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            '//Q:DOOR PANEL (QuestionGroup):
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            '//Q:Steel Slab Style (Question):
            If (Not Group1_DoorPanel Is Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Falls back to the parent's FindQuestion with the door panel names when nothing
                ' was found locally.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", g, Q2_DoorPanel_SteelSlabStyle)
            End If
            If (Not Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            '//Q:SIDELITE PANEL (QuestionGroup):
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            '//Q:Steel Sidelite Style (Question):
            If (Not Group3_SidelitePanel Is Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' Same fallback for the sidelite question, with its own group and question names.
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q4_SidelitePanel_SteelSideliteStyle)
            End If
            If (Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow as AWindow)
            ' Stores the window, then reads the product type and resolves both panel questions.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE141
        ''' <summary>
        ''' Window the snapshot reads from. Each init method below returns at once unless this has
        ''' been assigned before the call.
        ''' </summary>
        Public oWindow As AWindow
        '//Product Type ID (ProductTypes):
        '//Color Finish Flag (Boolean):
        ''' <summary>
        ''' Unlike the sibling classes, the CFNotSet flags here have no initializer, so they start
        ''' False rather than True. iPType likewise holds the enum's default value until
        ''' InitOtherFields runs, not an explicit ProductTypes.Unknown.
        ''' </summary>
        Public CF_A11I596C3 As Boolean
        '//Color Finish Flag (Boolean):
        Public CF_A11I596C4 As Boolean
        '//Q:DOOR PANEL (QuestionGroup):
        Public Group1_DoorPanel As QuestionGroup
        '//Q:Steel Slab Style (Question):
        Public Q2_DoorPanel_SteelSlabStyle As Question
        ''' <summary>
        ''' Backend name of the door slab answer, filled by InitQuestions1 when the question is
        ''' found on the window or its parent.
        ''' </summary>
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        '//Q:SIDELITE PANEL (QuestionGroup):
        Public Group3_SidelitePanel As QuestionGroup
        '//Q:Steel Sidelite Style (Question):
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        ''' <summary>
        ''' Keeps its default of Nothing here, because no method in this class assigns it.
        ''' </summary>
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        '//Methods:

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
        	' The product type is read from the window only when one is present.
        	If oWindow Is Nothing Then Exit Sub
        	'//Product Type ID (ProductTypes):
        	iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' With no window, the Door Panel group, the question and its answer stay Nothing.
            If oWindow Is Nothing Then Exit Sub
            '//Q:DOOR PANEL (QuestionGroup):
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            '//Q:Steel Slab Style (Question):
            If (Not Group1_DoorPanel Is Nothing) Then
                ' Skipped when the window returned no Door Panel group.
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                ' The parent is asked for ("Door Panel", "Steel Slab Style") only when the local
                ' lookup left the question at Nothing.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", g, Q2_DoorPanel_SteelSlabStyle)
            End If
            If (Not Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                ' The answer is copied only when a question was found, so a missing question
                ' leaves it at Nothing.
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

    End Class

#End Region

End Class
