' Caches, for several kinds of window, the questions the enclosing class reads from an AWindow,
' along with the backend names of their current answers. Each nested WindowInfo class stores the
' window in its constructor and then runs its Init methods in a fixed order. Every Init method
' returns at once when the window is Nothing, which leaves its fields at Nothing, False or zero. A
' question is looked up first in the window's own named group. Only when that fails and a parent
' window exists does the parent's FindQuestion fill it in. Answer strings are copied once, at
' construction, while the Question fields keep the objects themselves.
Option Strict Off
Option Explicit On
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE499
        ''' <summary>
        ''' Resolves the Hardware group's Lock Type question and caches its answer. It reads only
        ''' oWindow and writes only the Hardware fields, so it works the same whether or not
        ''' InitQuestions1 found anything.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            ' With no window there is nothing to search, so the Hardware group, question and
            ' answer fields keep their default Nothing, and every reader of them must allow for
            ' that.
            If oWindow Is Nothing Then Return
            ' This holds only the window's own group. If the question is later found through the
            ' parent, the parent's group is not stored here, so Group3_Hardware can be Nothing
            ' while Q4_Hardware_LockType is set.
            Group3_Hardware = oWindow.QuestionGroups("Hardware")
            ' A Nothing group is taken to mean this window does not have it, and the direct
            ' question lookup is skipped rather than indexing into a missing group.
            If Not (Group3_Hardware Is Nothing) Then
                Q4_Hardware_LockType = Group3_Hardware.Questions("Lock Type")
            End If
            ' The parent fallback is tried only when a parent exists. A window with no parent and
            ' no Hardware group simply ends with no Lock Type question.
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' This local receives the group that FindQuestion reports through its ByRef
                ' argument. Because it is local, the class field for the group is never
                ' overwritten with the parent's group.
                Dim oGroup As QuestionGroup = Nothing
                ' The Is Nothing guard keeps a question already found on this window from being
                ' replaced by the parent's. For example, if the child window lacks a Hardware
                ' group and the parent has one containing Lock Type, the field ends up holding the
                ' parent's question and the answer below is read from it.
                If Q4_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oGroup, Q4_Hardware_LockType)
            End If
            ' The answer is read only when one of the two lookups succeeded. Otherwise the answer
            ' string stays Nothing.
            If Not Q4_Hardware_LockType Is Nothing Then
                ' The backend name is copied as it is at construction. A later change to the
                ' answer can be seen through the Question object, but not through this string.
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Me.oWindow must be assigned first, because every Init method reads that field and would
        ''' return immediately while it is still Nothing. The parameter has the same name as the
        ''' field, which is why Me is needed.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNPE499
    ''' <summary>
    ''' Holds a window's series number together with its Screen and Unit Type questions. The fields
    ''' are public and are set only while the constructor runs.
    ''' </summary>
    Private Class WindowInfo_WNPE504
        ''' <summary>
        ''' This is the single source that every Init method in this class reads from.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' It stays 0 when the class is built with Nothing, so a 0 here does not by itself show
        ''' that a series was read.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' This step is kept apart from the question lookups, so the series number is copied even
        ''' when no question can be found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenHandleModel As Question
        Public QV2_Screen_ScreenHandleModelAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_Assembly As Question
        Public QV4_UnitType_AssemblyAnswer As String
        Public Q5_UnitType_ProductBranding As Question
        Public QV5_UnitType_ProductBrandingAnswer As String
        ''' <summary>
        ''' The Screen Handle Model lookup has two stages, first the window's own Screen group and
        ''' then the parent's FindQuestion, and it finishes with the answer copy.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not (Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenHandleModel = Group1_Screen.Questions("Screen Handle Model")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' When the question was already found locally, this line does nothing. When
                ' neither stage finds it, the field and its answer string both stay Nothing.
                If Q2_Screen_ScreenHandleModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", oGroup, Q2_Screen_ScreenHandleModel)
            End If
            If Not Q2_Screen_ScreenHandleModel Is Nothing Then
                QV2_Screen_ScreenHandleModelAnswer = Q2_Screen_ScreenHandleModel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Two questions come from one group, and each falls back to the parent on its own.
        ''' Assembly may therefore come from this window while Product Branding comes from the
        ''' parent.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group3_UnitType Is Nothing) Then
                Q4_UnitType_Assembly = Group3_UnitType.Questions("Assembly")
                ' Both questions are indexed from the same group reference. If the group holds
                ' only Assembly, Product Branding is left for the parent search below.
                Q5_UnitType_ProductBranding = Group3_UnitType.Questions("Product Branding")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' A single oGroup local serves both FindQuestion calls. The second call's output
                ' replaces the first's, and neither value is read afterwards.
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q4_UnitType_Assembly)
                If Q5_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oGroup, Q5_UnitType_ProductBranding)
            End If
            ' The answer fields are set independently, so one of them can hold a backend name
            ' while the other is still Nothing.
            If Not Q4_UnitType_Assembly Is Nothing Then
                QV4_UnitType_AssemblyAnswer = Q4_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Not Q5_UnitType_ProductBranding Is Nothing Then
                QV5_UnitType_ProductBrandingAnswer = Q5_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The series number is read first, then the Screen step, then the Unit Type step. None of
        ''' these reads another step's fields, so iSeriesID is set even when every question lookup
        ''' fails.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNPE504
    ''' <summary>
    ''' Has the same fields and lookups as WindowInfo_WNPE504. Any renamed group or question text
    ''' has to be changed in each class that repeats it.
    ''' </summary>
    Private Class WindowInfo_WNPE503
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' This copies only SeriesID and, like the other Init methods, is skipped entirely for a
        ''' Nothing window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenHandleModel As Question
        Public QV2_Screen_ScreenHandleModelAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_Assembly As Question
        Public QV4_UnitType_AssemblyAnswer As String
        Public Q5_UnitType_ProductBranding As Question
        Public QV5_UnitType_ProductBrandingAnswer As String
        ''' <summary>
        ''' The group and question names here must match the window's text exactly, because the same
        ''' strings are passed to both the local and the parent lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not (Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenHandleModel = Group1_Screen.Questions("Screen Handle Model")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenHandleModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", oGroup, Q2_Screen_ScreenHandleModel)
            End If
            If Not Q2_Screen_ScreenHandleModel Is Nothing Then
                QV2_Screen_ScreenHandleModelAnswer = Q2_Screen_ScreenHandleModel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Assembly and Product Branding are each optional. A window that has the Unit Type group
        ''' but only one of the two questions gets the other one from its parent, if it has one.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group3_UnitType Is Nothing) Then
                Q4_UnitType_Assembly = Group3_UnitType.Questions("Assembly")
                Q5_UnitType_ProductBranding = Group3_UnitType.Questions("Product Branding")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q4_UnitType_Assembly)
                If Q5_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oGroup, Q5_UnitType_ProductBranding)
            End If
            If Not Q4_UnitType_Assembly Is Nothing Then
                QV4_UnitType_AssemblyAnswer = Q4_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Not Q5_UnitType_ProductBranding Is Nothing Then
                QV5_UnitType_ProductBrandingAnswer = Q5_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The order matches WindowInfo_WNPE504: series number, then Screen, then Unit Type.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNPE503
    ''' <summary>
    ''' Like WindowInfo_WNPE504, but it reads only Assembly from the Unit Type group and has no
    ''' Product Branding fields.
    ''' </summary>
    Private Class WindowInfo_WNPE505
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenHandleModel As Question
        Public QV2_Screen_ScreenHandleModelAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_Assembly As Question
        Public QV4_UnitType_AssemblyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not (Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenHandleModel = Group1_Screen.Questions("Screen Handle Model")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' This parent lookup runs only when the window has a parent and its own Screen
                ' group did not provide the question.
                If Q2_Screen_ScreenHandleModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", oGroup, Q2_Screen_ScreenHandleModel)
            End If
            If Not Q2_Screen_ScreenHandleModel Is Nothing Then
                QV2_Screen_ScreenHandleModelAnswer = Q2_Screen_ScreenHandleModel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Only Assembly is resolved here. A missing Unit Type group leaves Group3_UnitType as
        ''' Nothing, while the question may still arrive from the parent.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group3_UnitType Is Nothing) Then
                Q4_UnitType_Assembly = Group3_UnitType.Questions("Assembly")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q4_UnitType_Assembly)
            End If
            If Not Q4_UnitType_Assembly Is Nothing Then
                QV4_UnitType_AssemblyAnswer = Q4_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Three steps run in order. Each one guards against a Nothing window on its own, so a
        ''' Nothing argument produces an object whose fields are all at their defaults.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNPE505
    ''' <summary>
    ''' Its fields and lookups match WindowInfo_WNPE505 one for one.
    ''' </summary>
    Private Class WindowInfo_WNPE506
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenHandleModel As Question
        Public QV2_Screen_ScreenHandleModelAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_Assembly As Question
        Public QV4_UnitType_AssemblyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not (Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenHandleModel = Group1_Screen.Questions("Screen Handle Model")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' Example: the window has a Screen group without Screen Handle Model, and the
                ' parent has it. Q2 then holds the parent's question, while Group1_Screen holds
                ' the window's own group.
                If Q2_Screen_ScreenHandleModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", oGroup, Q2_Screen_ScreenHandleModel)
            End If
            If Not Q2_Screen_ScreenHandleModel Is Nothing Then
                QV2_Screen_ScreenHandleModelAnswer = Q2_Screen_ScreenHandleModel.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group3_UnitType Is Nothing) Then
                Q4_UnitType_Assembly = Group3_UnitType.Questions("Assembly")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' The same fallback applies to Assembly. The oGroup value set by FindQuestion is
                ' discarded once this method returns.
                If Q4_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q4_UnitType_Assembly)
            End If
            If Not Q4_UnitType_Assembly Is Nothing Then
                QV4_UnitType_AssemblyAnswer = Q4_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNPE506
    ''' <summary>
    ''' Caches only the series number and the Unit Type group's Assembly question.
    ''' </summary>
    Private Class WindowInfo_WNPE507
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String
        ''' <summary>
        ''' Here the Unit Type group is the first and only group read, so its fields carry the 1 and
        ''' 2 numbering instead of 3 and 4.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q2_UnitType_Assembly)
            End If
            If Not Q2_UnitType_Assembly Is Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' There is no second question step. The constructor copies the series number and then
        ''' resolves Assembly.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub 'New
    End Class 'WindowInfo_WNPE507
    ''' <summary>
    ''' Reads three Unit Type questions and the Hardware Lock Type question, and never reads
    ''' SeriesID.
    ''' </summary>
    Private Class WindowInfo_WNPE501
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        Public Q6_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                ' Each of the three questions is indexed from the same group. The ones that are
                ' absent fall through to the parent search one by one.
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                Q5_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                ' The key has two spaces before the parenthesis. The same text is passed to the
                ' parent search below, so both must keep matching the question's name exactly or
                ' neither lookup finds it.
                Q6_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q5_UnitType_UnitType)
                ' This is called only if the local lookup left the field Nothing. If it still
                ' finds nothing, QV6 stays Nothing.
                If Q6_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Q6_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
            If Not Q5_UnitType_UnitType Is Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
            ' Each of the three answers is guarded separately, so any subset of them may be
            ' filled.
            If Not Q6_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q6_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_LockType As Question
        Public QV4_Hardware_LockTypeAnswer As String
        ''' <summary>
        ''' The Hardware lookup works exactly as in WindowInfo_WNPE499: the local group first, then
        ''' the parent, then the answer copy.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_Hardware = oWindow.QuestionGroups("Hardware")
            If Not (Group3_Hardware Is Nothing) Then
                Q4_Hardware_LockType = Group3_Hardware.Questions("Lock Type")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oGroup, Q4_Hardware_LockType)
            End If
            If Not Q4_Hardware_LockType Is Nothing Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' There is no InitOtherFields here. The window is stored and then the two question steps
        ''' run in order.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNPE501
    ''' <summary>
    ''' Holds the same four questions as WindowInfo_WNPE501, but Show Additional Options sits in the
    ''' Q5 fields and Unit Type in the Q6 fields, the reverse of that class. Code that reads either
    ''' class must use that class's own field names.
    ''' </summary>
    Private Class WindowInfo_WNPE495
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Q6_UnitType_UnitType As Question
        Public QV6_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
                ' The key keeps the same double space as in WindowInfo_WNPE501, so both classes
                ' look up the same question text.
                Q5_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
                Q6_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                If Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Q5_UnitType_ShowAdditionalOptionsInternalOnly)
                ' The parent fallback for Unit Type runs only when the local group did not supply
                ' it. The other two questions are checked separately just above.
                If Q6_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q6_UnitType_UnitType)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
            If Not Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
            If Not Q6_UnitType_UnitType Is Nothing Then
                QV6_UnitType_UnitTypeAnswer = Q6_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_LockType As Question
        Public QV4_Hardware_LockTypeAnswer As String
        ''' <summary>
        ''' Resolves only Lock Type, in the same way as the other Hardware steps in this class
        ''' family.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_Hardware = oWindow.QuestionGroups("Hardware")
            If Not (Group3_Hardware Is Nothing) Then
                Q4_Hardware_LockType = Group3_Hardware.Questions("Lock Type")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oGroup, Q4_Hardware_LockType)
            End If
            If Not Q4_Hardware_LockType Is Nothing Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The Unit Type questions are resolved before Hardware. The two steps write separate
        ''' fields, so each succeeds or fails on its own.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub 'New
    End Class 'WindowInfo_WNPE495
    ''' <summary>
    ''' Holds only the window and its series number. No question groups are searched.
    ''' </summary>
    Private Class WindowInfo_WNPE433
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' With a Nothing window the object still exists, but iSeriesID remains 0.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub 'New
    End Class 'WindowInfo_WNPE433
    ''' <summary>
    ''' Adds the window's base product type to the series number and caches the Operating Panel
    ''' (Exterior View) question.
    ''' </summary>
    Private Class WindowInfo_WNPE489
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The explicit 0 is the value kept when oWindow is Nothing, because InitOtherFields then
        ''' returns before assigning.
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
            ' Both values are copied in the same step, so they are either both read or both left
            ' at their defaults.
            iBasePType = oWindow.BaseProductType
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' The parentheses in the name are part of the lookup key and must be kept as
                ' written for the parent search to match.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The series number and product type are copied first, then the single question is
        ''' resolved.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub 'New
    End Class 'WindowInfo_WNPE489
    ''' <summary>
    ''' Has the same fields and steps as WindowInfo_WNPE489: series number, base product type and
    ''' the Operating Panel (Exterior View) question.
    ''' </summary>
    Private Class WindowInfo_WNPE490
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = 0
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' The parent is consulted only when this window's Unit Type group is missing or
                ' lacks the question.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub 'New
    End Class 'WindowInfo_WNPE490
    ''' <summary>
    ''' Caches only the Operating Panel (Exterior View) question, with no series number or product
    ''' type.
    ''' </summary>
    Private Class WindowInfo_WNPE491
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' As in the other classes, oGroup receives the parent's group and is then dropped.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' A single lookup step. A Nothing window leaves the group, question and answer all at
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub 'New
    End Class 'WindowInfo_WNPE491
    Partial Private Class WindowInfo_WNPE492
        ''' <summary>
        ''' These fields start as Nothing, False and Nothing until something assigns them.
        ''' </summary>
        Public oWindow As AWindow
        Public CF_AcI631Cmo As Boolean
        Public Group1_Hardware As QuestionGroup
        ''' <summary>
        ''' This holds the Hardware group's Footlock question, and QV2 holds its answer's backend
        ''' name.
        ''' </summary>
        Public Q2_Hardware_Footlock As Question
        Public QV2_Hardware_FootlockAnswer As String
    End Class 'WindowInfo_WNPE492

End Class 'GeneratedScript_BillOfMaterials
