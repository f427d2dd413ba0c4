' Caches, for one window, the answers to a few configuration questions so that bill-of-materials
' logic can read them as plain fields. The nested WindowInfo classes are built around an AWindow.
' Some of them copy a window property such as product type or series ID. Each InitQuestions method
' looks up a named question group on the window and fetches named questions from it. For any
' question still Nothing, it falls back to the parent window's FindQuestion. It then copies each
' found question's current backend answer name, or its float value, into a paired field. Values
' are read once, when the instance is built, so later answer changes are not seen by an existing
' instance.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " WindowInfo Classes "

#Region "PMC_WNAE_RoutingCode"
    Partial Private Class WindowInfo_WNAE202

        ''' <summary>
        ''' Holds a ProductTypes value set from the integer literal 0, so the field has a defined
        ''' value before any window data is read.
        ''' </summary>
        Public iPType As ProductTypes = 0

        'Grouped Questions In Order By Frequency Of Use

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Without a window there is nothing to query, so every question field stays Nothing
            ' and every answer field keeps its declared default.
            If (oWindow Is Nothing) Then Return
            ' The group is looked up by its display name; the code treats a Nothing result as the
            ' window not having that group and skips the direct question lookups.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group1_UnitType IsNot Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                ' The key has two spaces between "Options" and "(Internal Only)". It must match
                ' the question name exactly, and the same string is repeated in the parent
                ' fallback below, so both must change together.
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
                Q6_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
                Q7_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            ' The parent fallback runs even when the group was found on this window. A question
            ' missing from this window's group is therefore still searched for on the parent.
            If (oWindow.ParentWindow IsNot Nothing) Then
                ' qg is handed to each FindQuestion call in this block along with the question
                ' field, and it is dropped when the block ends.
                Dim qg As QuestionGroup = Nothing
                ' FindQuestion is called only while the field is still Nothing, so a question
                ' found on this window always takes precedence. For example, if this window has
                ' "Unit Type" but not "Assembly", only Assembly is taken from the parent.
                If (Q2_UnitType_UnitType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", qg, Q2_UnitType_UnitType)
                If (Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", qg, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
                If (Q6_UnitType_Assembly Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", qg, Q6_UnitType_Assembly)
                If (Q7_UnitType_OperatingPanelExteriorView Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", qg, Q7_UnitType_OperatingPanelExteriorView)
            End If
            ' The backend name is captured only for a question that was found. If a question is in
            ' neither this window nor its parent, its answer field stays Nothing, so readers of
            ' these fields must handle Nothing.
            If (Q2_UnitType_UnitType IsNot Nothing) Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If (Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing) Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            If (Q6_UnitType_Assembly IsNot Nothing) Then QV6_UnitType_AssemblyAnswer = Q6_UnitType_Assembly.CurrentAnswerBackendName
            If (Q7_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV7_UnitType_OperatingPanelExteriorViewAnswer = Q7_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same lookup-then-parent-fallback pattern as InitQuestions1, applied to the single Center
        ''' Panel (Exterior Row) question of the Required Panels group.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If (Group4_RequiredPanels IsNot Nothing) Then
                Q5_RequiredPanels_CenterPanelExteriorRow = Group4_RequiredPanels.Questions("Center Panel (Exterior Row)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q5_RequiredPanels_CenterPanelExteriorRow Is Nothing) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Panel (Exterior Row)", qg, Q5_RequiredPanels_CenterPanelExteriorRow)
            End If
            ' The answer stays Nothing when the Center Panel question was found on neither window.
            If (Q5_RequiredPanels_CenterPanelExteriorRow IsNot Nothing) Then QV5_RequiredPanels_CenterPanelExteriorRowAnswer = Q5_RequiredPanels_CenterPanelExteriorRow.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The window is stored before the Init methods run, because each Init method returns
        ''' immediately when oWindow is Nothing.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region
#Region "PMC_WNAE_SashStile"
    ''' <summary>
    ''' Holds a snapshot of the Unit Type and Required Panels questions for a window, without
    ''' copying any window-level property. Construction fills the fields once from the window and,
    ''' where needed, its parent.
    ''' </summary>
    Private Class WindowInfo_WNAE204
        ''' <summary>
        ''' The window passed to the constructor; every Init method reads from it and does nothing
        ''' when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow

        'Grouped Questions In Order By Frequency Of Use
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Each question field is paired with an answer field: the Q field keeps the Question
        ''' object found, and the QV field keeps its backend answer name as it was at construction.
        ''' </summary>
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        Public Group4_RequiredPanels As QuestionGroup
        ''' <summary>
        ''' The only Required Panels question this class reads, keyed by the exact name "Center
        ''' Right Panel (Exterior Row)".
        ''' </summary>
        Public Q5_RequiredPanels_CenterRightPanelExteriorRow As Question
        Public QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer As String

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With no window, both Unit Type question fields and their answers stay Nothing.
            If (oWindow Is Nothing) Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group1_UnitType IsNot Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            ' Fills only the questions this window did not supply, searching the parent under the
            ' same group and question names.
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q2_UnitType_UnitType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", qg, Q2_UnitType_UnitType)
                If (Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", qg, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            ' Answers are copied after both lookup stages, so they reflect whichever window, this
            ' one or the parent, supplied the question.
            If (Q2_UnitType_UnitType IsNot Nothing) Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If (Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing) Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Reads the Center Right Panel (Exterior Row) question using the same group lookup, parent
        ''' fallback and answer copy as InitQuestions1.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If (Group4_RequiredPanels IsNot Nothing) Then
                Q5_RequiredPanels_CenterRightPanelExteriorRow = Group4_RequiredPanels.Questions("Center Right Panel (Exterior Row)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                ' The parent is searched under the "Required Panels" group name even when this
                ' window lacks that group entirely.
                If (Q5_RequiredPanels_CenterRightPanelExteriorRow Is Nothing) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Right Panel (Exterior Row)", qg, Q5_RequiredPanels_CenterRightPanelExteriorRow)
            End If
            If (Q5_RequiredPanels_CenterRightPanelExteriorRow IsNot Nothing) Then QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer = Q5_RequiredPanels_CenterRightPanelExteriorRow.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window, then runs the two question lookups. This class has no InitOtherFields
        ''' step, so no product type or series ID is captured.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region
#Region "PMC_WNAE_VinylFin"
    ''' <summary>
    ''' Captures the window's product type together with four Unit Type answers and the Left Panel
    ''' (Exterior Row) answer from the Required Panels group.
    ''' </summary>
    Private Class WindowInfo_WNAE200
        Public oWindow As AWindow

        ''' <summary>
        ''' Keeps the ProductTypes value 0 when no window is supplied, because InitOtherFields
        ''' returns before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = 0

        'Grouped Questions In Order By Frequency Of Use
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Unit Type question and its captured backend answer; the answer is Nothing when the
        ''' question exists on neither window.
        ''' </summary>
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        ''' <summary>
        ''' Assembly and Operating Panel (Exterior View) are read from the same Unit Type group as
        ''' the two questions above, in one pass.
        ''' </summary>
        Public Q6_UnitType_Assembly As Question
        Public QV6_UnitType_AssemblyAnswer As String
        Public Q7_UnitType_OperatingPanelExteriorView As Question
        Public QV7_UnitType_OperatingPanelExteriorViewAnswer As String

        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_LeftPanelExteriorRow As Question
        Public QV5_RequiredPanels_LeftPanelExteriorRowAnswer As String

        ''' <summary>
        ''' Copies the window's ProductType into iPType. It runs before the question lookups, but it
        ''' writes no field they read, so its position in the constructor does not matter to them.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iPType = oWindow.ProductType
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' Looks up the group once, then reads four questions from it. If the group is missing,
            ' all four go straight to the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group1_UnitType IsNot Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
                Q6_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
                Q7_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                ' Each of the four parent lookups is independent, so the parent may supply any
                ' subset of them; for example, only Q7 is taken from the parent if this window has
                ' the other three.
                If (Q2_UnitType_UnitType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", qg, Q2_UnitType_UnitType)
                If (Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", qg, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
                If (Q6_UnitType_Assembly Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", qg, Q6_UnitType_Assembly)
                If (Q7_UnitType_OperatingPanelExteriorView Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", qg, Q7_UnitType_OperatingPanelExteriorView)
            End If
            ' Captures all four backend answer names. A question that was not found leaves its
            ' answer field at Nothing instead of raising an error.
            If (Q2_UnitType_UnitType IsNot Nothing) Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If (Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing) Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            If (Q6_UnitType_Assembly IsNot Nothing) Then QV6_UnitType_AssemblyAnswer = Q6_UnitType_Assembly.CurrentAnswerBackendName
            If (Q7_UnitType_OperatingPanelExteriorView IsNot Nothing) Then QV7_UnitType_OperatingPanelExteriorViewAnswer = Q7_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Reads the Left Panel (Exterior Row) question, falling back to the parent as the other
        ''' lookups do.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If (Group4_RequiredPanels IsNot Nothing) Then
                Q5_RequiredPanels_LeftPanelExteriorRow = Group4_RequiredPanels.Questions("Left Panel (Exterior Row)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q5_RequiredPanels_LeftPanelExteriorRow Is Nothing) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Left Panel (Exterior Row)", qg, Q5_RequiredPanels_LeftPanelExteriorRow)
            End If
            ' Stores the Left Panel (Exterior Row) backend answer name only when that question was
            ' located.
            If (Q5_RequiredPanels_LeftPanelExteriorRow IsNot Nothing) Then QV5_RequiredPanels_LeftPanelExteriorRowAnswer = Q5_RequiredPanels_LeftPanelExteriorRow.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Sets the window first, then the product type, then the two question groups. Each Init
        ''' step writes its own separate fields.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region
#Region "PMC_WNWC_Vinyl"
    ''' <summary>
    ''' Captures the window's series ID and three Frame questions. Two of them are stored as backend
    ''' answer names and the custom overall width as a float value.
    ''' </summary>
    Private Class WindowInfo_WNAE214
        Public oWindow As AWindow

        ''' <summary>
        ''' Stays at the Integer default of 0 when no window is given, since InitOtherFields returns
        ''' before the copy.
        ''' </summary>
        Public iSeriesID As Integer

        'Grouped Questions In Order By Frequency Of Use
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1.0F and is overwritten only when the custom width question is found. A value
        ''' of -1 therefore means the question was in neither window, or no window was supplied,
        ''' unless the question itself reports -1.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1.0F

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            ' Copies SeriesID once; later changes to the window's series are not reflected in this
            ' field.
            iSeriesID = oWindow.SeriesID
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' All three questions come from the single "Frame" group, so this class needs only one
            ' InitQuestions method.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                ' This question is read as a free numeric entry: its value is taken from
                ' CurrentFloatValue rather than from a backend answer name.
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                ' The parent fallback for Frame questions uses the same names as the direct
                ' lookups above; a rename must be made in both places.
                If (Q2_Frame_JambWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q2_Frame_JambWidth)
                If (Q3_Frame_OtherJambExtensionWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q3_Frame_OtherJambExtensionWidth)
                If (Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", qg, Q4_Frame_CustomJambOverallWidthFreeNumeric)
            End If
            If (Q2_Frame_JambWidth IsNot Nothing) Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            If (Q3_Frame_OtherJambExtensionWidth IsNot Nothing) Then QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            ' Worked case: if Custom Jamb Overall Width exists on neither window, QV4 keeps -1.0F;
            ' if it exists and holds 4.5, QV4 becomes 4.5.
            If (Q4_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing) Then QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
        End Sub

        ''' <summary>
        ''' Stores the window, copies the series ID, then runs the single Frame lookup.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "PMC_WNAE_NoFin"
    ''' <summary>
    ''' Reads the same series ID and Frame questions as WindowInfo_WNAE214, using its own copy of
    ''' the code, so a change to one class is not picked up by the other.
    ''' </summary>
    Private Class WindowInfo_WNAE215
        Public oWindow As AWindow

        ''' <summary>
        ''' Integer series ID copied from the window; it is 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        'Grouped Questions In Order By Frequency Of Use
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Same -1.0F default as in WindowInfo_WNAE214: it remains -1 when the custom width
        ''' question is found on neither window.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1.0F

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Returns early on a missing window, leaving iSeriesID at 0.
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' Looks up the "Frame" group by name. If it is absent, every Frame question is left to
            ' the parent fallback.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
            End If
            ' Parent lookups run only when a parent exists. Without one, questions missing here
            ' stay Nothing and their answers keep their defaults.
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q2_Frame_JambWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q2_Frame_JambWidth)
                If (Q3_Frame_OtherJambExtensionWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q3_Frame_OtherJambExtensionWidth)
                If (Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", qg, Q4_Frame_CustomJambOverallWidthFreeNumeric)
            End If
            ' Backend names are captured for Jamb Width and Other Jamb Extension Width; the custom
            ' width is captured below as a float.
            If (Q2_Frame_JambWidth IsNot Nothing) Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            If (Q3_Frame_OtherJambExtensionWidth IsNot Nothing) Then QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            ' Replaces the -1.0F default with the question's current float value only when the
            ' question was found.
            If (Q4_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing) Then QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
        End Sub

        ''' <summary>
        ''' Same construction order as WindowInfo_WNAE214: store the window, copy the series ID,
        ''' read the Frame group.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

#End Region
#Region "PMC_WNAE_Allied"
    ''' <summary>
    ''' Captures the series ID, two Unit Type answers and the Center Right Panel (Interior Row)
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNAE207
        Public oWindow As AWindow

        ''' <summary>
        ''' Series ID from the window; it stays 0 without one.
        ''' </summary>
        Public iSeriesID As Integer

        'Grouped Questions In Order By Frequency Of Use
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        Public Group4_RequiredPanels As QuestionGroup
        ''' <summary>
        ''' Keyed by "Center Right Panel (Interior Row)", which differs from the Exterior Row
        ''' question read by WindowInfo_WNAE204.
        ''' </summary>
        Public Q5_RequiredPanels_CenterRightPanelInteriorRow As Question
        Public QV5_RequiredPanels_CenterRightPanelInteriorRowAnswer As String

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Unit Type lookup with parent fallback, covering only the Unit Type and Show Additional
        ''' Options questions.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group1_UnitType IsNot Nothing) Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q2_UnitType_UnitType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", qg, Q2_UnitType_UnitType)
                ' The double space in the question name must be kept here as well, or the parent
                ' fallback will not match.
                If (Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", qg, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            If (Q2_UnitType_UnitType IsNot Nothing) Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If (Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing) Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Reads the Required Panels group for the Center Right Panel (Interior Row) question.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            Group4_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If (Group4_RequiredPanels IsNot Nothing) Then
                Q5_RequiredPanels_CenterRightPanelInteriorRow = Group4_RequiredPanels.Questions("Center Right Panel (Interior Row)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q5_RequiredPanels_CenterRightPanelInteriorRow Is Nothing) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Right Panel (Interior Row)", qg, Q5_RequiredPanels_CenterRightPanelInteriorRow)
            End If
            ' Leaves the answer at Nothing when the interior-row question was not found on either
            ' window.
            If (Q5_RequiredPanels_CenterRightPanelInteriorRow IsNot Nothing) Then QV5_RequiredPanels_CenterRightPanelInteriorRowAnswer = Q5_RequiredPanels_CenterRightPanelInteriorRow.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window first so the three Init methods, which each check oWindow, can read
        ''' from it.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region
#Region "PMC_WNAE_WoodFin"
    ''' <summary>
    ''' Captures the series ID plus questions from three groups: Glass, Unit Type and Required
    ''' Panels. Each group has its own Init method, and the numbers in the field names run across
    ''' all three groups.
    ''' </summary>
    Private Class WindowInfo_WNAE208
        Public oWindow As AWindow

        Public iSeriesID As Integer

        'Grouped Questions In Order By Frequency Of Use
        Public Group1_Glass As QuestionGroup
        ''' <summary>
        ''' Glazing Method question and its backend answer; the answer is Nothing if neither window
        ''' has the question.
        ''' </summary>
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        Public Group3_UnitType As QuestionGroup
        ''' <summary>
        ''' Unit Type questions are numbered 4 and 5 here because the Glass group and its question
        ''' take numbers 1 and 2.
        ''' </summary>
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        Public Group6_RequiredPanels As QuestionGroup
        Public Q7_RequiredPanels_LeftPanelInteriorRow As Question
        Public QV7_RequiredPanels_LeftPanelInteriorRowAnswer As String

        ''' <summary>
        ''' Copies SeriesID, or leaves 0 when no window is set.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' Glass is looked up first; its single question falls back to the parent under the
            ' "Glass" group name.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If (Group1_Glass IsNot Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q2_Glass_GlazingMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", qg, Q2_Glass_GlazingMethod)
            End If
            ' Captures the glazing method backend name once, at construction.
            If (Q2_Glass_GlazingMethod IsNot Nothing) Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Return
            ' Same Unit Type lookup as the other classes, with the parent searched for whichever
            ' of the two questions is missing.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group3_UnitType IsNot Nothing) Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
                Q5_UnitType_ShowAdditionalOptionsInternalOnly = Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q4_UnitType_UnitType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", qg, Q4_UnitType_UnitType)
                If (Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", qg, Q5_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            ' Answers are copied only for questions that were located; the others keep Nothing.
            If (Q4_UnitType_UnitType IsNot Nothing) Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            If (Q5_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing) Then QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Reads the Left Panel (Interior Row) question from the Required Panels group.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Return
            Group6_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            If (Group6_RequiredPanels IsNot Nothing) Then
                Q7_RequiredPanels_LeftPanelInteriorRow = Group6_RequiredPanels.Questions("Left Panel (Interior Row)")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                ' The parent is searched only when this window did not supply the Left Panel
                ' (Interior Row) question.
                If (Q7_RequiredPanels_LeftPanelInteriorRow Is Nothing) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Left Panel (Interior Row)", qg, Q7_RequiredPanels_LeftPanelInteriorRow)
            End If
            If (Q7_RequiredPanels_LeftPanelInteriorRow IsNot Nothing) Then QV7_RequiredPanels_LeftPanelInteriorRowAnswer = Q7_RequiredPanels_LeftPanelInteriorRow.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Runs the three group lookups after the series ID. Each writes its own separate fields,
        ''' so their order changes no result.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

#End Region
#Region "PMC_WNAE_ModernmizationWoodNoFrame"
    Partial Private Class WindowInfo_WNAE209
        ''' <summary>
        ''' The window this instance reads from; the Init methods below return immediately while it
        ''' is Nothing.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Series ID copied from the window by InitOtherFields; it stays 0 when the window is
        ''' Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        'Grouped Questions In Order By Frequency Of Use
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        Public Group6_RequiredPanels As QuestionGroup
        ''' <summary>
        ''' Pair for the Right Panel (Interior Row) question of the Required Panels group: the
        ''' Question object and its captured backend answer name.
        ''' </summary>
        Public Q7_RequiredPanels_RightPanelInteriorRow As Question
        Public QV7_RequiredPanels_RightPanelInteriorRowAnswer As String

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Guard so that a missing window leaves iSeriesID at 0 instead of failing.
            If (oWindow Is Nothing) Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Looks up Glazing Method on this window's Glass group, falls back to the parent window,
        ''' and captures the backend answer if the question is found.
        ''' </summary>
        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If (Group1_Glass IsNot Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim qg As QuestionGroup = Nothing
                If (Q2_Glass_GlazingMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", qg, Q2_Glass_GlazingMethod)
            End If
            ' The glazing method answer stays Nothing when the question is in neither this window
            ' nor its parent.
            If (Q2_Glass_GlazingMethod IsNot Nothing) Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#End Region

End Class
