' Builds per-window snapshots for bill-of-materials rules: each nested class takes one AWindow and
' copies the window attributes and configurator answers it needs into public fields. Every
' constructor stores the window first and then runs its init routines, because each routine exits
' at once when oWindow is Nothing and leaves the fields at their defaults. Question lookups follow
' one pattern: get the group by display name from the window, take the question from that group,
' and, when the question is still Nothing and a parent window exists, ask the parent's
' FindQuestion for the same group and question names. The current answer's backend name, or a
' float value for numeric questions, is then cached, so later changes on the window are not
' reflected in an instance.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    'Summary: Lock Station (182-750 or 750)
    Partial Private Class WindowInfo_WNPC393

        ''' <summary>
        ''' The window is assigned before the init calls because both of them test oWindow and do
        ''' nothing when it is Nothing; other fields are filled before the questions.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    'Summary: Tracks all LS - 574 parts in a D-Series unit
    Private Class WindowInfo_WNPC394
        ''' <summary>
        ''' Window this snapshot was taken from; a Nothing window leaves both copied fields at their
        ''' initial values.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied once at construction, so it reflects the series at that moment only; stays 0 if
        ''' there is no window.
        ''' </summary>
        Public iSeriesID As Int32
        ''' <summary>
        ''' Starts as Nothing and keeps that value when oWindow is Nothing, since InitOtherFields
        ''' then exits before assigning.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        ''' <summary>
        ''' Copies series and product type straight from the window; no question lookup is involved
        ''' in this class.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            'Other fields initialization
            iSeriesID = me.oWindow.SeriesID
            iPType = me.oWindow.ProductType
        End Sub

        ''' <summary>
        ''' No question lookup runs here, only the direct copy of window attributes.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    'Summary: Lock station color/finish if not set (allows color selection of locks by item)
    Private Class WindowInfo_WNPC383
        Public oWindow As AWindow
        Public CFNotSet_AcI719Cs As Boolean = True
        Public CF_AcI719Cs As Boolean

        ''' <summary>
        ''' The group, question and answer fields form a chain: the group is looked up on this
        ''' window, the question comes from that group or from the parent window, and the answer is
        ''' read from whichever question was found.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        ''' <summary>
        ''' Remains Nothing when neither this window nor its parent supplies the question, so
        ''' consumers must handle a Nothing answer.
        ''' </summary>
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Resolves the frame options color answer in three steps: own group, parent-window
        ''' fallback, then reading the answer; for example a window whose "Color / Finish" group
        ''' lacks the question but whose parent has it ends up with the parent's current answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' If this returns Nothing, the question field stays Nothing and the parent lookup
            ' below gets a chance to fill it.
            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            ' Without a parent window there is no fallback, so a question missing here leaves both
            ' question and answer Nothing.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                ' The fallback runs only when the window's own group did not yield the question,
                ' so a question on the window itself always wins over the parent's.
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' The question field itself is passed as the target of the lookup; the group
                    ' result in oQuestionGroup is not used afterward.
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroup, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            ' The answer is read only after both lookups, from whichever window supplied the
            ' question.
            If Me.Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                Me.QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Assigning oWindow first matters because InitQuestions1 exits immediately when it is
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow


            InitQuestions1()
        End Sub
    End Class

    'Summary: Same as Window 383 but B-Series.  Lock station color/finish if not set (allows color selection of locks by item)
    Private Class WindowInfo_WNPC384
        Public oWindow As AWindow
        Public CFNotSet_AcI720Cs As Boolean = True
        Public CF_AcI720Cs As Boolean

        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Same lookup order as the D-series counterpart: own "Color / Finish" group first, parent
        ''' window second, answer last.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            ' The parent fallback covers both a missing group and a group that lacks the question,
            ' since either leaves the question field Nothing.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroup, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            ' Reads CurrentAnswerBackendName, the backend name rather than any display text, of
            ' the found question.
            If Me.Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                Me.QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only the question lookup runs; this class copies no other window attributes.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    'Summary: Weatherstrip (starstrip) consumption for D-series units
    Private Class WindowInfo_WNPC386
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String

        ''' <summary>
        ''' Finds the weatherstrip color under the "Frame" group, falling back to the parent window
        ''' when the window itself does not carry the question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_WeatherstripColor = Group1_Frame.Questions("Weatherstrip Color")
            End If
            ' If the window has no parent and no own question, QV2_Frame_WeatherstripColorAnswer
            ' stays Nothing.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oQuestionGroup, Q2_Frame_WeatherstripColor)
                End If
            End If
            ' Guard is required because the question may still be Nothing after both lookups.
            If Me.Q2_Frame_WeatherstripColor IsNot Nothing Then
                Me.QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored before InitQuestions1, which relies on it being set.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow


            InitQuestions1()
        End Sub
    End Class

    'Summary: Weatherstrip (starstrip) consumption for C (DB), X (DX), and Z (DXB) series units
    Private Class WindowInfo_WNPC385
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String

        ''' <summary>
        ''' Same weatherstrip lookup as the D-series snapshot, with identical group and question
        ''' names, so both resolve to the same answer for a given window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_WeatherstripColor = Group1_Frame.Questions("Weatherstrip Color")
            End If
            ' The parent is consulted only when the window exists and the own lookup failed.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oQuestionGroup, Q2_Frame_WeatherstripColor)
                End If
            End If
            If Me.Q2_Frame_WeatherstripColor IsNot Nothing Then
                Me.QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Construction captures the weatherstrip answer once; later answer changes need a new
        ''' instance.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    'Summary: Weatherstrip (starstrip) consumption for E (SSV) series units
    Private Class WindowInfo_WNPC389
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            ' Resolves the weatherstrip color answer from the window's "Frame" group or, failing
            ' that, from the parent window.
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_WeatherstripColor = Group1_Frame.Questions("Weatherstrip Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oQuestionGroup, Q2_Frame_WeatherstripColor)
                End If
            End If
            If Me.Q2_Frame_WeatherstripColor IsNot Nothing Then
                Me.QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window and captures the answer immediately.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    'Summary: Weatherstrip (starstrip) consumption for B (SSI) series units
    Private Class WindowInfo_WNPC388
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String

        ''' <summary>
        ''' Identical lookup chain to the other weatherstrip snapshots; only the class it feeds
        ''' differs.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_WeatherstripColor = Group1_Frame.Questions("Weatherstrip Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oQuestionGroup, Q2_Frame_WeatherstripColor)
                End If
            End If
            If Me.Q2_Frame_WeatherstripColor IsNot Nothing Then
                Me.QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' As in the sibling classes, the window must be set before InitQuestions1 runs.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    'Summary: Meccano Configuration is ON
    Private Class WindowInfo_WNPC375
        Public oWindow As AWindow

        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_MullingConstructionMethod As Question
        Public QV4_UnitType_MullingConstructionMethodAnswer As String

        ''' <summary>
        ''' First of two independent lookups; this one resolves the frame options color.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroup, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Me.Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                Me.QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Second lookup, for the mulling construction method under "Unit Type", with its own
        ''' parent-window fallback and its own answer field.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' A missing "Unit Type" group only affects this question; the color answer from
            ' InitQuestions1 is unaffected.
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Me.Group3_UnitType IsNot Nothing Then
                Me.Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q4_UnitType_MullingConstructionMethod Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQuestionGroup, Q4_UnitType_MullingConstructionMethod)
                End If
            End If
            If Me.Q4_UnitType_MullingConstructionMethod IsNot Nothing Then
                Me.QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Both lookups run in sequence and neither reads the other's result, so their order does
        ''' not change the outcome.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()

        End Sub
    End Class

    'Summary: Sill Flashing values
    Private Class WindowInfo_WNPC376
        Public oWindow As AWindow
        ''' <summary>
        ''' Series copied from the window at construction; stays 0 when there is no window.
        ''' </summary>
        Public iSeriesID As Int32

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Q3_Frame_AnodizedSillExtension As Question
        Public QV3_Frame_AnodizedSillExtensionAnswer As String

        ''' <summary>
        ''' Only copies the series ID; it shares the oWindow guard with the question lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            'Other fields initialization
            iSeriesID = me.oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Looks up two frame questions from one group fetch, then falls back per question to the
        ''' parent window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                ' Both questions come from the same group, so a missing "Frame" group leaves both
                ' for the parent fallback.
                Me.Q3_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                ' Each question falls back on its own; for example, if the window has "Sill Type"
                ' but not "Anodized Sill Extension", only the second is taken from the parent.
                If Q2_Frame_SillType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQuestionGroup, Q2_Frame_SillType)
                End If
                If Q3_Frame_AnodizedSillExtension Is Nothing Then
                    ' The same oQuestionGroup variable is reused for this call; only the question
                    ' result is read afterward.
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", oQuestionGroup, Q3_Frame_AnodizedSillExtension)
                End If
            End If
            ' Each answer is read independently, so one can be set while the other stays Nothing.
            If Me.Q2_Frame_SillType IsNot Nothing Then
                Me.QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
            If Me.Q3_Frame_AnodizedSillExtension IsNot Nothing Then
                Me.QV3_Frame_AnodizedSillExtensionAnswer = Q3_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Other fields are filled before questions, matching the order used in the other
        ''' snapshots.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    'Summary: base color for lock station for D-series units.  Also only applicable to X Series for proper screen part selection
    Private Class WindowInfo_WNPC377
        Public oWindow As AWindow
        Public iSeriesID As Int32

        ''' <summary>
        ''' The only data this snapshot captures is the series ID; there is no question lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            'Other fields initialization
            iSeriesID = me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Stores the window and copies its series ID.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    'Summary: base color for lock station for D-series units
    Private Class WindowInfo_WNPC380
        Public oWindow As AWindow
        Public iSeriesID As Int32

        ''' <summary>
        ''' Group and question here share the display name "Base Color"; both names are passed to
        ''' the parent lookup below.
        ''' </summary>
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            'Other fields initialization
            iSeriesID = me.oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Resolves the base color from the window, falling back to the parent window when the
        ''' window lacks it.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")
            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    ' The first argument names the group and the second the question, both "Base
                    ' Color" in this case.
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroup, Q2_BaseColor_BaseColor)
                End If
            End If
            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Series first, then the base color lookup; each step exits early on a Nothing window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    'Summary: Tracks the interior extrusion base color (Under Track Extrusion) for C, X, and Z Series Units (7750, 776, 877)
    Private Class WindowInfo_WNPC381
        Public oWindow As AWindow
        Public iSeriesID As Int32

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q9_BaseColor_InteriorAluminumBaseColor As Question
        Public QV9_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q5_Frame_OtherJambExtensionWidth As Question
        Public QV5_Frame_OtherJambExtensionWidthAnswer As String
        Public Q6_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 and stays -1 when neither window supplies the custom jamb width question,
        ''' which lets callers tell "not found" apart from a real value of 0.
        ''' </summary>
        Public QV6_Frame_CustomJambOverallWidthFloatValue As Single = - 1
        Public Q7_Frame_BaseJambDepth As Question
        Public QV7_Frame_BaseJambDepthAnswer As String
        Public Q8_Frame_SillType As Question
        Public QV8_Frame_SillTypeAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            'Other fields initialization
            iSeriesID = me.oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Resolves two base color questions from one "Base Color" group fetch, with separate
        ''' parent fallbacks.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")
            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                ' Pulled from the same group as the base color, so both depend on that one group
                ' lookup.
                Me.Q9_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroup, Q2_BaseColor_BaseColor)
                End If
                ' This fallback runs even when the base color was found locally; each question is
                ' checked on its own.
                If Q9_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oQuestionGroup, Q9_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Me.Q9_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                Me.QV9_BaseColor_InteriorAluminumBaseColorAnswer = Q9_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves five frame questions in one pass: one group fetch, then a parent fallback for
        ''' each question still missing, then one answer read per question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Me.Group3_Frame = Me.oWindow.QuestionGroups("Frame")
            If Me.Group3_Frame IsNot Nothing Then
                Me.Q4_Frame_JambWidth = Group3_Frame.Questions("Jamb Width")
                Me.Q5_Frame_OtherJambExtensionWidth = Group3_Frame.Questions("Other Jamb Extension Width")
                ' This is a free numeric question, so its value is read as a float below instead
                ' of as an answer backend name.
                Me.Q6_Frame_CustomJambOverallWidthFreeNumeric = Group3_Frame.Questions("Custom Jamb Overall Width")
                Me.Q7_Frame_BaseJambDepth = Group3_Frame.Questions("Base Jamb Depth")
                Me.Q8_Frame_SillType = Group3_Frame.Questions("Sill Type")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                ' Fallbacks are independent; a window may supply some frame questions itself and
                ' take the rest from its parent.
                If Q4_Frame_JambWidth Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQuestionGroup, Q4_Frame_JambWidth)
                End If
                If Q5_Frame_OtherJambExtensionWidth Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oQuestionGroup, Q5_Frame_OtherJambExtensionWidth)
                End If
                If Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oQuestionGroup, Q6_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If Q7_Frame_BaseJambDepth Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oQuestionGroup, Q7_Frame_BaseJambDepth)
                End If
                If Q8_Frame_SillType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQuestionGroup, Q8_Frame_SillType)
                End If
            End If
            If Me.Q4_Frame_JambWidth IsNot Nothing Then
                Me.QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Me.Q5_Frame_OtherJambExtensionWidth IsNot Nothing Then
                Me.QV5_Frame_OtherJambExtensionWidthAnswer = Q5_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Me.Q6_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                ' CurrentFloatValue replaces the -1 default only when the question was found on
                ' one of the two windows.
                Me.QV6_Frame_CustomJambOverallWidthFloatValue = Q6_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Me.Q7_Frame_BaseJambDepth IsNot Nothing Then
                Me.QV7_Frame_BaseJambDepthAnswer = Q7_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If Me.Q8_Frame_SillType IsNot Nothing Then
                Me.QV8_Frame_SillTypeAnswer = Q8_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Three init steps in order: series ID, base color questions, then frame questions; none
        ''' reads a value set by another.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    'Summary: base color for lock station for X & Z - Series units
    Private Class WindowInfo_WNPC382
        Public oWindow As AWindow
        Public CFNotSet_AcI718Cs As Boolean = True
        Public CF_AcI718Cs As Boolean

        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Resolves the frame options color through the window's "Color / Finish" group, then the
        ''' parent window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroup, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Me.Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                Me.QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window and captures the color answer once.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    'Summary: Anodized head receiver extension for lock station
    Private Class WindowInfo_WNPC364
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_OtherJambExtensionWidth As Question
        Public QV2_Frame_OtherJambExtensionWidthAnswer As String

        ''' <summary>
        ''' Finds "Other Jamb Extension Width" in the "Frame" group, falling back to the parent
        ''' window when the question is missing here.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oQuestionGroup, Q2_Frame_OtherJambExtensionWidth)
                End If
            End If
            ' The answer is stored as a backend name string; it stays Nothing when no question was
            ' found.
            If Me.Q2_Frame_OtherJambExtensionWidth IsNot Nothing Then
                Me.QV2_Frame_OtherJambExtensionWidthAnswer = Q2_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Construction is the only place the lookup runs, so the answer is a snapshot.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    'Summary: Item Tag For Lock Station (1812012 1201085 1201090 1201067)
    Private Class WindowInfo_WNPC371
        Public oWindow As AWindow
        Public iSeriesID As Int32

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_InteriorAluminumBaseColor As Question
        Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            'Other fields initialization
            iSeriesID = me.oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Looks up only the interior aluminum base color, using the same own-window-then-parent
        ''' order as the other snapshots.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")
            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    ' The parent fallback is the only source when the window lacks the "Base
                    ' Color" group entirely.
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oQuestionGroup, Q2_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            If Me.Q2_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                Me.QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Series ID is copied before the question lookup; both exit early when the window is
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    'Summary: Add Brickmould or Nail Fin extrusion cut length values
    Partial Private Class WindowInfo_WNPC372
        Public oWindow As AWindow
        ''' <summary>
        ''' Holds the window's base product type converted to text by ToString.
        ''' </summary>
        Public sBasePType As String

        ''' <summary>
        ''' Three group, question and answer chains are declared here, for brickmould or nail fin,
        ''' frame options color and base color.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Fills only sBasePType; like the other routines it does nothing when oWindow is Nothing,
        ''' leaving the string Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            'Other fields initialization
            sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub
    End Class


End Class
