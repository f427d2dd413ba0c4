' Nested snapshot classes for the bill-of-materials script. Each constructor stores the window or
' window set it is given and at once copies the answers or values it needs into public fields. A
' question is looked up by group name and then by question name on the window itself. Any question
' still Nothing is searched for on the parent window under the same two names. Each found
' question's CurrentAnswerBackendName is cached in a matching QV string, so later code reads
' strings instead of walking the question tree again.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV498


        ''' <summary>
        ''' Each CFNotSet_ flag starts True, and nothing in this constructor or its lookup changes
        ''' it.
        ''' </summary>
        Public CFNotSet_A11I520Cfd As Boolean = True
        Public CFNotSet_A11I520Cac As Boolean = True
        Public CFNotSet_A11I520Csa As Boolean = True
        Public CFNotSet_A11I520Csl As Boolean = True
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        ''' <summary>
        ''' Resolves the Frame group's PVC Multipurpose moulding question and caches its answer. It
        ''' must run after oWindow is set: with oWindow Nothing it returns at once and every field
        ''' keeps its default.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The group is looked up by its display name and kept in a field, so the same group
            ' can be reached later without another lookup.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            ' VB names are case-insensitive, so group1_frame is the Group1_Frame field just
            ' assigned. If the window has no Frame group, the question is simply left Nothing
            ' here.
            If group1_frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = group1_frame.Questions.Item("PVC Multipurpose moulding")
            End If
            ' The parent is searched only when one exists and only for a question the local lookup
            ' left Nothing, so a question on the window itself always takes precedence.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch variable that FindQuestion is handed for the group; nothing reads it
                ' afterwards.
                Dim dummyGr As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", dummyGr, Q2_Frame_PVCMultipurposemoulding)
            End If
            ' If neither the window nor its parent yields the question, the answer field stays
            ' Nothing, not an empty string, so readers must allow for Nothing.
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' oWindow is assigned before InitQuestions1 because the lookup reads it. Reversing the two
        ''' lines would leave every question and answer field Nothing.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Per-window snapshot of four Frame questions and two Unit Type questions, filled in the
    ''' constructor, beside three CF_ Booleans that each have a CFNotSet_ flag.
    ''' </summary>
    Private Class WindowInfo_WNAIV494


        ''' <summary>
        ''' The window the snapshot was taken from. The answers are copied once at construction, so
        ''' assigning this field later does not refresh them.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and its CF_ partner starts False, the Boolean default.
        ''' The constructor changes neither.
        ''' </summary>
        Public CFNotSet_A11I520Cfx As Boolean = True
        Public CF_A11I520Cfx As Boolean
        Public CFNotSet_A11I520Cfd As Boolean = True
        Public CF_A11I520Cfd As Boolean
        Public CFNotSet_A11I520Cf As Boolean = True
        Public CF_A11I520Cf As Boolean
        ''' <summary>
        ''' The group and Question references are kept beside their answer strings, so callers can
        ''' reach the live Question as well as the answer read at construction.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_Weatherstrip As Question
        Public QV2_Frame_WeatherstripAnswer As String
        Public Q5_Frame_ExteriorFrameMaterial As Question
        Public QV5_Frame_ExteriorFrameMaterialAnswer As String
        Public Q6_Frame_PVCMultipurposemoulding As Question
        Public QV6_Frame_PVCMultipurposemouldingAnswer As String
        Public Q8_Frame_PolyflexStrip As Question
        Public QV8_Frame_PolyflexStripAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_DirectSetSideliteOptions As Question
        Public QV4_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q7_UnitType_SwingOrientation As Question
        Public QV7_UnitType_SwingOrientationAnswer As String
        ''' <summary>
        ''' All four Frame questions come from one group lookup, and each one still missing is then
        ''' searched for separately on the parent. Example: if the window's Frame group has
        ''' Weatherstrip but not Polyflex Strip, Q2 comes from the window and Q8 from
        ''' ParentWindow.FindQuestion.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            ' With no Frame group on the window, all four questions stay Nothing here and depend
            ' entirely on the parent search below.
            If group1_frame IsNot Nothing Then
                Q2_Frame_Weatherstrip = group1_frame.Questions.Item("Weatherstrip")
                Q5_Frame_ExteriorFrameMaterial = group1_frame.Questions.Item("Exterior Frame Material")
                Q6_Frame_PVCMultipurposemoulding = group1_frame.Questions.Item("PVC Multipurpose moulding")
                Q8_Frame_PolyflexStrip = group1_frame.Questions.Item("Polyflex Strip")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' One scratch group variable serves all four searches, and the group each call
                ' reports is discarded.
                Dim dummyGr As QuestionGroup = Nothing
                If Q2_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", dummyGr, Q2_Frame_Weatherstrip)
                If Q5_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", dummyGr, Q5_Frame_ExteriorFrameMaterial)
                If Q6_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", dummyGr, Q6_Frame_PVCMultipurposemoulding)
                If Q8_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", dummyGr, Q8_Frame_PolyflexStrip)
            End If
            ' Answers are copied only after both lookup stages, so a question found on the parent
            ' still gets its answer cached.
            If Q2_Frame_Weatherstrip IsNot Nothing Then
                QV2_Frame_WeatherstripAnswer = Q2_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
            If Q5_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV5_Frame_ExteriorFrameMaterialAnswer = Q5_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q6_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV6_Frame_PVCMultipurposemouldingAnswer = Q6_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Q8_Frame_PolyflexStrip IsNot Nothing Then
                QV8_Frame_PolyflexStripAnswer = Q8_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Same two-stage lookup for the Unit Type group. It shares only oWindow with
        ''' InitQuestions1, so the two produce the same fields whichever runs first.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If group3_unittype IsNot Nothing Then
                Q4_UnitType_DirectSetSideliteOptions = group3_unittype.Questions.Item("Direct Set Sidelite Options")
                Q7_UnitType_SwingOrientation = group3_unittype.Questions.Item("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                If Q4_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", dummyGr, Q4_UnitType_DirectSetSideliteOptions)
                If Q7_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", dummyGr, Q7_UnitType_SwingOrientation)
            End If
            If Q4_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV4_UnitType_DirectSetSideliteOptionsAnswer = Q4_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Q7_UnitType_SwingOrientation IsNot Nothing Then
                QV7_UnitType_SwingOrientationAnswer = Q7_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Both init methods read oWindow, so it is stored first. Passing Nothing yields an object
        ''' whose question, group and answer fields are all Nothing.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Single-question Frame snapshot: only PVC Multipurpose moulding is resolved. Six CF_
    ''' Booleans, each with a CFNotSet_ flag that starts True, are declared beside it.
    ''' </summary>
    Private Class WindowInfo_WNAIV499


        Public oWindow As AWindow
        ''' <summary>
        ''' These flag and value pairs start True and False, and construction leaves them as they
        ''' are.
        ''' </summary>
        Public CFNotSet_A11I521Cfd As Boolean = True
        Public CF_A11I521Cfd As Boolean
        Public CFNotSet_A11I521Cac As Boolean = True
        Public CF_A11I521Cac As Boolean
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I521Csl As Boolean = True
        Public CF_A11I521Csl As Boolean
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        ''' <summary>
        ''' Local Frame group first, then the parent window, and the answer is copied only when a
        ''' Question was found by either route.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If group1_frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = group1_frame.Questions.Item("PVC Multipurpose moulding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", dummyGr, Q2_Frame_PVCMultipurposemoulding)
            End If
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window before the lookup that depends on it.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Same four Frame and two Unit Type lookups as the other multi-question snapshots, but with a
    ''' different set of CF_ fields, including an A11I517C3 pair.
    ''' </summary>
    Private Class WindowInfo_WNAIV495


        Public oWindow As AWindow
        ''' <summary>
        ''' Every CFNotSet_ flag here starts True beside a CF_ value that starts False.
        ''' </summary>
        Public CFNotSet_A11I521Cfx As Boolean = True
        Public CF_A11I521Cfx As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Cfd As Boolean = True
        Public CF_A11I521Cfd As Boolean
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CF_A11I521Cf As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_Weatherstrip As Question
        Public QV2_Frame_WeatherstripAnswer As String
        Public Q5_Frame_ExteriorFrameMaterial As Question
        Public QV5_Frame_ExteriorFrameMaterialAnswer As String
        Public Q6_Frame_PVCMultipurposemoulding As Question
        Public QV6_Frame_PVCMultipurposemouldingAnswer As String
        Public Q8_Frame_PolyflexStrip As Question
        Public QV8_Frame_PolyflexStripAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_DirectSetSideliteOptions As Question
        Public QV4_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q7_UnitType_SwingOrientation As Question
        Public QV7_UnitType_SwingOrientationAnswer As String
        ''' <summary>
        ''' Each of the four Frame questions is looked up on the window, then on the parent if still
        ''' Nothing, then its CurrentAnswerBackendName is stored. A question found on neither leaves
        ''' its answer Nothing.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If group1_frame IsNot Nothing Then
                Q2_Frame_Weatherstrip = group1_frame.Questions.Item("Weatherstrip")
                Q5_Frame_ExteriorFrameMaterial = group1_frame.Questions.Item("Exterior Frame Material")
                Q6_Frame_PVCMultipurposemoulding = group1_frame.Questions.Item("PVC Multipurpose moulding")
                Q8_Frame_PolyflexStrip = group1_frame.Questions.Item("Polyflex Strip")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                If Q2_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", dummyGr, Q2_Frame_Weatherstrip)
                If Q5_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", dummyGr, Q5_Frame_ExteriorFrameMaterial)
                If Q6_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", dummyGr, Q6_Frame_PVCMultipurposemoulding)
                If Q8_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", dummyGr, Q8_Frame_PolyflexStrip)
            End If
            If Q2_Frame_Weatherstrip IsNot Nothing Then
                QV2_Frame_WeatherstripAnswer = Q2_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
            If Q5_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV5_Frame_ExteriorFrameMaterialAnswer = Q5_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q6_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV6_Frame_PVCMultipurposemouldingAnswer = Q6_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Q8_Frame_PolyflexStrip IsNot Nothing Then
                QV8_Frame_PolyflexStripAnswer = Q8_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Unit Type answers follow the same order of steps. A missing Unit Type group on the
        ''' window does not stop the parent search, because that search depends only on
        ''' ParentWindow.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If group3_unittype IsNot Nothing Then
                Q4_UnitType_DirectSetSideliteOptions = group3_unittype.Questions.Item("Direct Set Sidelite Options")
                Q7_UnitType_SwingOrientation = group3_unittype.Questions.Item("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                If Q4_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", dummyGr, Q4_UnitType_DirectSetSideliteOptions)
                If Q7_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", dummyGr, Q7_UnitType_SwingOrientation)
            End If
            If Q4_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV4_UnitType_DirectSetSideliteOptionsAnswer = Q4_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Q7_UnitType_SwingOrientation IsNot Nothing Then
                QV7_UnitType_SwingOrientationAnswer = Q7_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be set before either init call, or both return early and the snapshot stays
        ''' empty.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Single-question Frame snapshot of PVC Multipurpose moulding, with six CF_ Booleans and their
    ''' CFNotSet_ flags, which start True.
    ''' </summary>
    Private Class WindowInfo_WNAIV500


        Public oWindow As AWindow
        Public CFNotSet_A11I522Cfd As Boolean = True
        Public CF_A11I522Cfd As Boolean
        Public CFNotSet_A11I522Cac As Boolean = True
        Public CF_A11I522Cac As Boolean
        Public CFNotSet_A11I522Csa As Boolean = True
        Public CF_A11I522Csa As Boolean
        Public CFNotSet_A11I522Csl As Boolean = True
        Public CF_A11I522Csl As Boolean
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        ''' <summary>
        ''' The parent search runs only for a question the window's own Frame group did not supply.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If group1_frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = group1_frame.Questions.Item("PVC Multipurpose moulding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", dummyGr, Q2_Frame_PVCMultipurposemoulding)
            End If
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window first, since InitQuestions1 returns at once when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Four Frame and two Unit Type lookups like the other multi-question snapshots, with its own
    ''' CF_ fields, including an A11I517C4 pair.
    ''' </summary>
    Private Class WindowInfo_WNAIV496


        Public oWindow As AWindow
        ''' <summary>
        ''' CFNotSet_ flags start True and CF_ values start False, and construction sets neither.
        ''' </summary>
        Public CFNotSet_A11I522Cfx As Boolean = True
        Public CF_A11I522Cfx As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Cfd As Boolean = True
        Public CF_A11I522Cfd As Boolean
        Public CFNotSet_A11I522Cf As Boolean = True
        Public CF_A11I522Cf As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_Weatherstrip As Question
        Public QV2_Frame_WeatherstripAnswer As String
        Public Q5_Frame_ExteriorFrameMaterial As Question
        Public QV5_Frame_ExteriorFrameMaterialAnswer As String
        Public Q6_Frame_PVCMultipurposemoulding As Question
        Public QV6_Frame_PVCMultipurposemouldingAnswer As String
        Public Q8_Frame_PolyflexStrip As Question
        Public QV8_Frame_PolyflexStripAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_DirectSetSideliteOptions As Question
        Public QV4_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q7_UnitType_SwingOrientation As Question
        Public QV7_UnitType_SwingOrientationAnswer As String
        ''' <summary>
        ''' If ParentWindow is Nothing, any question the window lacks stays Nothing and its answer
        ''' string stays Nothing too.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If group1_frame IsNot Nothing Then
                Q2_Frame_Weatherstrip = group1_frame.Questions.Item("Weatherstrip")
                Q5_Frame_ExteriorFrameMaterial = group1_frame.Questions.Item("Exterior Frame Material")
                Q6_Frame_PVCMultipurposemoulding = group1_frame.Questions.Item("PVC Multipurpose moulding")
                Q8_Frame_PolyflexStrip = group1_frame.Questions.Item("Polyflex Strip")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' All four FindQuestion calls reuse this one variable, and its result is ignored.
                Dim dummyGr As QuestionGroup = Nothing
                If Q2_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", dummyGr, Q2_Frame_Weatherstrip)
                If Q5_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", dummyGr, Q5_Frame_ExteriorFrameMaterial)
                If Q6_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", dummyGr, Q6_Frame_PVCMultipurposemoulding)
                If Q8_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", dummyGr, Q8_Frame_PolyflexStrip)
            End If
            If Q2_Frame_Weatherstrip IsNot Nothing Then
                QV2_Frame_WeatherstripAnswer = Q2_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
            If Q5_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV5_Frame_ExteriorFrameMaterialAnswer = Q5_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q6_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV6_Frame_PVCMultipurposemouldingAnswer = Q6_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Q8_Frame_PolyflexStrip IsNot Nothing Then
                QV8_Frame_PolyflexStripAnswer = Q8_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Unit Type lookup, independent of the Frame lookup except for sharing oWindow.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If group3_unittype IsNot Nothing Then
                Q4_UnitType_DirectSetSideliteOptions = group3_unittype.Questions.Item("Direct Set Sidelite Options")
                Q7_UnitType_SwingOrientation = group3_unittype.Questions.Item("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                If Q4_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", dummyGr, Q4_UnitType_DirectSetSideliteOptions)
                If Q7_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", dummyGr, Q7_UnitType_SwingOrientation)
            End If
            If Q4_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV4_UnitType_DirectSetSideliteOptionsAnswer = Q4_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Q7_UnitType_SwingOrientation IsNot Nothing Then
                QV7_UnitType_SwingOrientationAnswer = Q7_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Runs both lookups immediately, so every answer field reflects the window's state at
        ''' construction time only.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Captures only the window's product type, without any question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV659


        Public oWindow As AWindow
        ''' <summary>
        ''' Starts at the enumeration's zero value and keeps it when no window is given.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)
        ''' <summary>
        ''' Copies ProductType once, so later changes on the window are not reflected here.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub


        ''' <summary>
        ''' oWindow is set before InitOtherFields, which reads it.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of the Frame group's Base Jamb Depth question and its answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNPC7


        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BaseJambDepth As Question
        Public QV2_Frame_BaseJambDepthAnswer As String
        ''' <summary>
        ''' Local Frame group first, then the parent window if the question is still Nothing. The
        ''' answer is read only from a Question that was found.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If group1_frame IsNot Nothing Then
                Q2_Frame_BaseJambDepth = group1_frame.Questions.Item("Base Jamb Depth")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                ' A window whose own Frame group lacks Base Jamb Depth can still inherit it from
                ' its parent.
                If Q2_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", dummyGr, Q2_Frame_BaseJambDepth)
            End If
            ' With no question found anywhere, QV2_Frame_BaseJambDepthAnswer stays Nothing.
            If Q2_Frame_BaseJambDepth IsNot Nothing Then
                QV2_Frame_BaseJambDepthAnswer = Q2_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window before reading from it.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of the Color / Finish group's Frame Options Color answer, beside six CF_ Booleans
    ''' and their CFNotSet_ flags.
    ''' </summary>
    Private Class WindowInfo_WNPC10


        Public oWindow As AWindow
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and each CF_ value starts False, and the constructor
        ''' alters none of them.
        ''' </summary>
        Public CFNotSet_AcI45C1p As Boolean = True
        Public CF_AcI45C1p As Boolean
        Public CFNotSet_IsExtJambE4P5625 As Boolean = True
        Public CF_IsExtJambE4P5625 As Boolean
        Public CFNotSet_IsExtJambE5P5 As Boolean = True
        Public CF_IsExtJambE5P5 As Boolean
        Public CFNotSet_IsExtJambE6P5625 As Boolean = True
        Public CF_IsExtJambE6P5625 As Boolean
        Public CFNotSet_IsExtJambE7P25 As Boolean = True
        Public CF_IsExtJambE7P25 As Boolean
        Public CFNotSet_AcI45C2p As Boolean = True
        Public CF_AcI45C2p As Boolean
        ''' <summary>
        ''' The group reference is cached for reuse; it stays Nothing when the window has no Color /
        ''' Finish group.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        ''' <summary>
        ''' Resolves Frame Options Color with the same two-stage lookup as the Frame snapshots, but
        ''' under the Color / Finish group name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The group name contains spaces and a slash, and it must match exactly the name used
            ' in the parent search below.
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If group1_colorfinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = group1_colorfinish.Questions.Item("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGr As QuestionGroup = Nothing
                ' Parent fallback under the same group and question names, only when the local
                ' lookup found nothing.
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", dummyGr, Q2_ColorFinish_FrameOptionsColor)
            End If
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Assigns oWindow before the lookup that reads it.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Window-set snapshot that reads the Overall Frame Width dimension value once at construction.
    ''' </summary>
    Private Class WindowSetInfo_WNPC10

        ''' <summary>
        ''' The window set read from. Unlike the question lookups, there is no parent fallback for
        ''' dimensions.
        ''' </summary>
        Public windowSet As AWindowset
        Public D3_OverallFrameWidthFree As Dimension
        ''' <summary>
        ''' Starts at -1 and stays -1 when the window set is Nothing or has no Overall Frame Width
        ''' dimension, so -1 means no value was read.
        ''' </summary>
        Public DV3_OverallFrameWidthValue As Single = -1
        <JitInPKCaching>
        Private Sub InitDimensions()
            If windowSet Is Nothing Then Return
            D3_OverallFrameWidthFree = windowSet.Dimensions.Item("Overall Frame Width")
            ' Case-insensitive name: this is D3_OverallFrameWidthFree, just assigned. The value is
            ' copied only when the dimension exists.
            If d3_overallframewidthfree IsNot Nothing Then
                DV3_OverallFrameWidthValue = d3_overallframewidthfree.Value
            End If
        End Sub
        <JitInPKCaching>
        Public Sub New(windowSet As AWindowset)
            Me.windowSet = windowSet
            InitDimensions()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNPC12

        ''' <summary>
        ''' The window whose Frame and Color / Finish answers these fields are meant to hold.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' These CF_ Booleans have no CFNotSet_ partner here and start False.
        ''' </summary>
        Public CF_AcI439Cfx As Boolean
        Public CF_AcI439Ccomp As Boolean
        Public CF_AcI439Cmag As Boolean
        ''' <summary>
        ''' Frame group with its Weatherstrip Color and Weatherstrip questions, and their cached
        ''' answer strings, which start Nothing.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Q5_Frame_Weatherstrip As Question
        Public QV5_Frame_WeatherstripAnswer As String
        ''' <summary>
        ''' Color / Finish group with its Frame Options Color question and its answer string, which
        ''' starts Nothing.
        ''' </summary>
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String
    End Class
End Class
