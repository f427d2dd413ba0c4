' Builds one nested class per window kind, each caching selected questions of an AWindow and the
' backend names of their current answers. Each constructor stores the window first and then runs
' its Init methods in a fixed order. Each Init method looks up a named group on the window itself
' and takes its questions from it, then asks the parent window's FindQuestion for any question
' still Nothing, and last copies CurrentAnswerBackendName into the matching QV string field. Some
' classes also copy ProductType or SeriesID in InitOtherFields.
Imports WeltaRia.CommonCode


Imports WeltaRia
Imports WeltaRia.Reports
Imports ZALDETIA.Paradigm3Plus.Reports.XtraReports
Imports ZALDETIA.PkConfig
Imports ZALDETIA.PKMath
Imports WeltaRia.XtraReportTools


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAE209
        ''' <summary>
        ''' Reads the Unit Type group and two of its questions. The constructor calls it after
        ''' InitOtherFields and InitQuestions1. It checks oWindow again itself rather than relying
        ''' on the caller.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            ' The constructor calls every Init method even when the window is Nothing, so each one
            ' needs this guard; with a Nothing window all fields keep their defaults.
            If oWindow Is Nothing Then Return
            ' The code allows Item to return Nothing here; in that case both questions stay
            ' Nothing and only the parent fallback below can supply them.
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
                ' The key has two spaces before the parenthesis. The same literal is repeated in
                ' the fallback call below, and the two must stay identical.
                Q5_UnitType_ShowAdditionalOptionsInternalOnly = Group3_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If
            ' Only questions still Nothing after the local lookup are passed to the parent, so a
            ' question found in this window's own group is never replaced by the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' oGroup starts as Nothing and is passed to every fallback call in this block;
                ' nothing here reads it afterwards.
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q4_UnitType_UnitType)
                If Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Q5_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            ' An answer is copied only for a question that was found. If neither this window nor
            ' its parent yields Unit Type, for example, QV4_UnitType_UnitTypeAnswer is left
            ' untouched.
            If Q4_UnitType_UnitType IsNot Nothing Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            If Q5_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Applies the same three steps (local group, parent fallback, answer copy) to the single
        ''' Right Panel (Interior Row) question of Required Panels.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return
            ' Reassigned on every call, even when the result is Nothing.
            Group6_RequiredPanels = oWindow.QuestionGroups.Item("Required Panels")
            If Group6_RequiredPanels IsNot Nothing Then
                Q7_RequiredPanels_RightPanelInteriorRow = Group6_RequiredPanels.Questions.Item("Right Panel (Interior Row)")
            End If
            ' With no parent window there is no second chance, so a question missing from the
            ' local group stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q7_RequiredPanels_RightPanelInteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Right Panel (Interior Row)", oGroup, Q7_RequiredPanels_RightPanelInteriorRow)
            End If
            ' This string is the only value read from the question here. A later change to the
            ' answer on the window does not update it unless this method runs again.
            If Q7_RequiredPanels_RightPanelInteriorRow IsNot Nothing Then QV7_RequiredPanels_RightPanelInteriorRowAnswer = Q7_RequiredPanels_RightPanelInteriorRow.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' oWindow must be assigned before the Init calls, because each of them reads it and
        ''' returns early when it is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    ''' <summary>
    ''' Caches the Screen group (questions Q2 and Q6) and the Unit Type group (Q4 and Q5) of one
    ''' window. The numbers in the field names run across both groups rather than restarting per
    ''' group.
    ''' </summary>
    Private Class WindowInfo_WNAE211
        ''' <summary>
        ''' Written only by the constructor and read by every Init method.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        ''' <summary>
        ''' Holds the backend name of the answer, not the Question. It stays Nothing when the
        ''' question is found neither locally nor through the parent.
        ''' </summary>
        Public QV2_Screen_ScreenOptionAnswer As String
        Public Q6_Screen_ScreenShippedSeparately As Question
        Public QV6_Screen_ScreenShippedSeparatelyAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public Q5_UnitType_Assembly As Question
        Public QV5_UnitType_AssemblyAnswer As String
        ''' <summary>
        ''' Handles the Screen group: it takes both questions locally, falls back to the parent for
        ''' whichever is missing, then copies their answers.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' If the window has no Screen group, both questions are left for the parent fallback
            ' below.
            Group1_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions.Item("Screen Option")
                Q6_Screen_ScreenShippedSeparately = Group1_Screen.Questions.Item("Screen Shipped Separately")
            End If
            ' Each question is retried on its own, so one found locally and one found through the
            ' parent can be mixed.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                If Q6_Screen_ScreenShippedSeparately Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Shipped Separately", oGroup, Q6_Screen_ScreenShippedSeparately)
            End If
            ' The two copies are independent. A missing Screen Option does not stop Screen Shipped
            ' Separately from being read.
            If Q2_Screen_ScreenOption IsNot Nothing Then QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            If Q6_Screen_ScreenShippedSeparately IsNot Nothing Then QV6_Screen_ScreenShippedSeparatelyAnswer = Q6_Screen_ScreenShippedSeparately.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Does the same for the Unit Type group, with Unit Type and Assembly as its questions.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
                Q5_UnitType_Assembly = Group3_UnitType.Questions.Item("Assembly")
            End If
            ' The fallback passes the group name "Unit Type" along with each question name,
            ' matching the local lookup above.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q4_UnitType_UnitType)
                If Q5_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q5_UnitType_Assembly)
            End If
            ' Runs after the fallback, so an answer is captured whichever window supplied the
            ' question.
            If Q4_UnitType_UnitType IsNot Nothing Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            If Q5_UnitType_Assembly IsNot Nothing Then QV5_UnitType_AssemblyAnswer = Q5_UnitType_Assembly.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' InitQuestions1 and InitQuestions2 write separate fields, so their order does not change
        ''' the result; what matters is that oWindow is set first.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Caches two questions of the Frame group and the Unit Type question of one window.
    ''' </summary>
    Private Class WindowInfo_WNAE213
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' One statement declares both Question fields; each starts as Nothing.
        ''' </summary>
        Public Q2_Frame_BrickmouldorNailFin, Q3_Frame_InteriorPVCJTrim34 As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer, QV3_Frame_InteriorPVCJTrim34Answer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions.Item("Brickmould or Nail Fin")
                ' VB doubles a quote mark inside a string literal, so the key read is Interior PVC
                ' "J" Trim 3/4" with real quote marks around J and after 3/4.
                Q3_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions.Item("Interior PVC ""J"" Trim 3/4""")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' As with the other questions, the parent is asked only after the local Frame
                ' group failed to supply this one.
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oGroup, Q2_Frame_BrickmouldorNailFin)
                ' This must be the same escaped literal as the local lookup above, or the fallback
                ' would search under a different name.
                If Q3_Frame_InteriorPVCJTrim34 Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", oGroup, Q3_Frame_InteriorPVCJTrim34)
            End If
            ' With no Frame group and no parent window, both Frame answer fields stay Nothing.
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            If Q3_Frame_InteriorPVCJTrim34 IsNot Nothing Then QV3_Frame_InteriorPVCJTrim34Answer = Q3_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' Uses the numbering Group4 and Q5 here, while other classes number the same Unit Type
            ' lookup differently.
            Group4_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q5_UnitType_UnitType)
            End If
            ' The Unit Type answer is read independently of the Frame answers captured in
            ' InitQuestions1.
            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Both Init methods read only oWindow and write separate fields, so they need no other
        ''' setup.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Caches three Unit Type questions. They all come from one group, so a single Init method
    ''' reads them all.
    ''' </summary>
    Private Class WindowInfo_WNAE199
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly, Q3_UnitType_ShowAdditionalOptionsInternalOnly, Q4_UnitType_UnitType As Question
        Public QV2_UnitType_AssemblyAnswer, QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, QV4_UnitType_UnitTypeAnswer As String
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' A single Item call serves all three question lookups below.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions.Item("Assembly")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
                Q4_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            ' Each of the three questions has its own fallback check, so any subset can come from
            ' the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q2_UnitType_Assembly)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q4_UnitType_UnitType)
            End If
            ' Three separate guards let a missing question leave only its own answer Nothing.
            If Q2_UnitType_Assembly IsNot Nothing Then QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            If Q4_UnitType_UnitType IsNot Nothing Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The whole state of this class comes from oWindow through InitQuestions1.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Caches the Assembly and Unit Type questions of the Unit Type group. It is the smallest of
    ''' these classes, with one group and one Init method.
    ''' </summary>
    Private Class WindowInfo_WNAE210
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly, Q3_UnitType_UnitType As Question
        Public QV2_UnitType_AssemblyAnswer, QV3_UnitType_UnitTypeAnswer As String
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' When this is Nothing, both questions depend entirely on the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions.Item("Assembly")
                Q3_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' The group name passed here, "Unit Type", is the same string used for the local
                ' Item call above.
                If Q2_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q2_UnitType_Assembly)
                If Q3_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q3_UnitType_UnitType)
            End If
            ' Copies the backend names once. The fields keep these strings until something
            ' reassigns them.
            If Q2_UnitType_Assembly IsNot Nothing Then QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            If Q3_UnitType_UnitType IsNot Nothing Then QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Stores the window before InitQuestions1, which returns early if it is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Declares the same fields and runs the same lookups as WindowInfo_WNAE211: Screen with Q2 and
    ''' Q6, then Unit Type with Q4 and Q5.
    ''' </summary>
    Private Class WindowInfo_WNAE212
        Public oWindow As AWindow
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String
        Public Q6_Screen_ScreenShippedSeparately As Question
        Public QV6_Screen_ScreenShippedSeparatelyAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public Q5_UnitType_Assembly As Question
        Public QV5_UnitType_AssemblyAnswer As String
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The code allows a window with no Screen group; its questions are then looked up only
            ' through the parent.
            Group1_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions.Item("Screen Option")
                Q6_Screen_ScreenShippedSeparately = Group1_Screen.Questions.Item("Screen Shipped Separately")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' Fallback for Screen Option, used only when the local group did not supply it.
                If Q2_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                If Q6_Screen_ScreenShippedSeparately Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Shipped Separately", oGroup, Q6_Screen_ScreenShippedSeparately)
            End If
            If Q2_Screen_ScreenOption IsNot Nothing Then QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            If Q6_Screen_ScreenShippedSeparately IsNot Nothing Then QV6_Screen_ScreenShippedSeparatelyAnswer = Q6_Screen_ScreenShippedSeparately.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Handles the Unit Type group in the same way as InitQuestions1 handles Screen.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
                Q5_UnitType_Assembly = Group3_UnitType.Questions.Item("Assembly")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q4_UnitType_UnitType)
                If Q5_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q5_UnitType_Assembly)
            End If
            ' Unit Type and Assembly answers are copied separately, so either can be Nothing on
            ' its own.
            If Q4_UnitType_UnitType IsNot Nothing Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            If Q5_UnitType_Assembly IsNot Nothing Then QV5_UnitType_AssemblyAnswer = Q5_UnitType_Assembly.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The call order is fixed but free of dependency, since each method fills separate fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Caches the window's product type, four Unit Type questions, and the Right Panel (Exterior
    ''' Row) question of Required Panels.
    ''' </summary>
    Private Class WindowInfo_WNAE201
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts at 0. InitOtherFields replaces it with oWindow.ProductType, so it stays 0 only
        ''' when oWindow is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = 0
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType, Q3_UnitType_ShowAdditionalOptionsInternalOnly, Q6_UnitType_Assembly, Q7_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_UnitTypeAnswer, QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, QV6_UnitType_AssemblyAnswer, QV7_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_RightPanelExteriorRow As Question
        Public QV5_RequiredPanels_RightPanelExteriorRowAnswer As String
        ''' <summary>
        ''' Copies the product type before any question lookup. The lookups neither read nor change
        ''' it.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' All four Unit Type questions come from this one group when it exists.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
                Q6_UnitType_Assembly = Group1_UnitType.Questions.Item("Assembly")
                Q7_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            ' Up to four fallback calls can run, one for each question still missing after the
            ' local lookup.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q2_UnitType_UnitType)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
                If Q6_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q6_UnitType_Assembly)
                If Q7_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q7_UnitType_OperatingPanelExteriorView)
            End If
            ' Each answer field is set only if its own question was found, so the four can be
            ' filled in any combination.
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            If Q6_UnitType_Assembly IsNot Nothing Then QV6_UnitType_AssemblyAnswer = Q6_UnitType_Assembly.CurrentAnswerBackendName
            If Q7_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV7_UnitType_OperatingPanelExteriorViewAnswer = Q7_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' Reads a second group, Required Panels, separately from Unit Type.
            Group4_RequiredPanels = oWindow.QuestionGroups.Item("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                Q5_RequiredPanels_RightPanelExteriorRow = Group4_RequiredPanels.Questions.Item("Right Panel (Exterior Row)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' The parent is asked only for the Right Panel (Exterior Row) question, and only
                ' when it was not found locally.
                If Q5_RequiredPanels_RightPanelExteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Right Panel (Exterior Row)", oGroup, Q5_RequiredPanels_RightPanelExteriorRow)
            End If
            If Q5_RequiredPanels_RightPanelExteriorRow IsNot Nothing Then QV5_RequiredPanels_RightPanelExteriorRowAnswer = Q5_RequiredPanels_RightPanelExteriorRow.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' InitOtherFields runs first, but the question methods do not depend on iPType, so only
        ''' the assignment to oWindow must come first.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Caches the window's series ID, two Unit Type questions, and the Center Left Panel (Interior
    ''' Row) question.
    ''' </summary>
    Private Class WindowInfo_WNAE205
        Public oWindow As AWindow
        ''' <summary>
        ''' Has no initializer, so it holds the Integer default 0 unless InitOtherFields copies
        ''' SeriesID.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType, Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV2_UnitType_UnitTypeAnswer, QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_CenterLeftPanelInteriorRow As Question
        Public QV5_RequiredPanels_CenterLeftPanelInteriorRowAnswer As String
        ''' <summary>
        ''' Returns before reading SeriesID when there is no window, leaving iSeriesID at 0.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q2_UnitType_UnitType)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' Required Panels is looked up separately. When it is missing, the single question
            ' here falls to the parent lookup.
            Group4_RequiredPanels = oWindow.QuestionGroups.Item("Required Panels")
            If Group4_RequiredPanels IsNot Nothing Then
                Q5_RequiredPanels_CenterLeftPanelInteriorRow = Group4_RequiredPanels.Questions.Item("Center Left Panel (Interior Row)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' Uses the same group and question strings as the local lookup above.
                If Q5_RequiredPanels_CenterLeftPanelInteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Left Panel (Interior Row)", oGroup, Q5_RequiredPanels_CenterLeftPanelInteriorRow)
            End If
            If Q5_RequiredPanels_CenterLeftPanelInteriorRow IsNot Nothing Then QV5_RequiredPanels_CenterLeftPanelInteriorRowAnswer = Q5_RequiredPanels_CenterLeftPanelInteriorRow.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Same sequence as WindowInfo_WNAE201: other fields, then the Unit Type questions, then
        ''' Required Panels.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAE206
        ''' <summary>
        ''' Caches the series ID, two Unit Type questions, and the Center Panel (Interior Row)
        ''' question of one window.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Integer default 0 until InitOtherFields copies oWindow.SeriesID.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType, Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV2_UnitType_UnitTypeAnswer, QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As QuestionGroup
        Public Q5_RequiredPanels_CenterPanelInteriorRow As Question
        Public QV5_RequiredPanels_CenterPanelInteriorRowAnswer As String
        ''' <summary>
        ''' Reads SeriesID only when a window is present.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Same Unit Type lookup as in WindowInfo_WNAE205, with local lookup first and the parent
        ''' only for missing questions.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q2_UnitType_UnitType)
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            ' Copies the answers only for questions found through either route. A missing question
            ' leaves its answer field unchanged.
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            If Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub
    End Class
End Class
