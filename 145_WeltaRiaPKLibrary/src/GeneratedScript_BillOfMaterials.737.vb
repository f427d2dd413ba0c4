' Gives the bill-of-materials script a set of small holder classes, each of which takes one window
' and copies into public fields the window facts the script reads later: question objects and
' their current backend answer names, a frame height, the series ID or the product type. Every
' constructor stores the window first and then runs its init methods, and each of these returns at
' once on a Nothing window, leaving the fields at their defaults. Question lookups try the
' window's own named group first and fall back to the parent window's FindQuestion only for
' questions still unset. Answers are read once, so a holder reflects the window as it was when
' built. The whole block compiles only when ExcludeFromBuild is not defined.
#If Not ExcludeFromBuild Then

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials

#Region "Private class for window info"
    Partial Private Class WindowInfo_WNPC578
        ' Its fields (oWindow, the custom jamb width starting at 0) are declared in
        ' GeneratedScript_BillOfMaterials.736.vb; this piece adds the constructor.
        ''' <summary>
        ''' Runs the other piece's init steps in order.
        ''' </summary>
        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            ' The window is stored before the init calls so that they run against it rather than
            ' against a Nothing field.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Caches the Exterior Aluminum Base Color question and its answer; with a Nothing window, or
    ''' with the question found neither locally nor through the parent, both stay Nothing.
    ''' </summary>
    Private Class WindowInfo_WNPC583
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Holds only the group found on this window itself, so it stays Nothing when the question
        ''' came from the parent fallback; test the question field, not this group, to know whether
        ''' the question was found.
        ''' </summary>
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            ' Without a window there is nothing to read; returning here keeps every field at
            ' Nothing instead of failing on the member access below.
            If oWindow Is Nothing Then
                Return
            End If
            ' Groups and questions are looked up by their display names, so these strings must
            ' match the configured names exactly or the local lookup misses and only the parent
            ' fallback can supply the question.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            ' The parent is searched only when one exists and the local lookup left the question
            ' unset. Example: a child window with no Base Color group leaves Group1 and Q2
            ' Nothing, the parent holds the question, so Q2 is filled from the parent while Group1
            ' stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' oFoundGroup is only the target for the group that FindQuestion reports; nothing
                ' in this method reads it afterward.
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oFoundGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If
            ' The backend name is copied once at construction, so a later change of answer does
            ' not reach this string; if no question was found the answer stays Nothing, and
            ' callers must allow for that.
            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitQuestions1 reads oWindow and returns early when it is Nothing, so the assignment
            ' above has to come first.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Performs the same lookup as the previous holder for the same question, but as a separate
    ''' type, so a change to one holder does not carry over to the other.
    ''' </summary>
    Private Class WindowInfo_WNPC584
        Public oWindow As WeltaRia.AWindow
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            ' A top-level window with no parent and no local question simply ends with Q2 and its
            ' answer Nothing; no error is raised here.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oFoundGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If
            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The constructor does all the work, so each new instance takes a fresh snapshot of
            ' the window's answer.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Caches the Base Color question and its answer; here the group and the question carry the
    ''' same name.
    ''' </summary>
    Private Class WindowInfo_WNPC571
        Public oWindow As WeltaRia.AWindow
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                ' The first Base Color string selects the group and this one selects the question
                ' inside it; renaming either in the configuration means changing only the matching
                ' string.
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    ' The same pair of names is repeated for the parent search, so the local and
                    ' fallback lookups must be kept in step when either name changes.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oFoundGroup, Q2_BaseColor_BaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                ' Left Nothing when the question was found in neither place.
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Reads a dimension rather than a question: the value of the window's Frame Height dimension.
    ''' </summary>
    Private Class WindowInfo_WNPC572
        Public oWindow As WeltaRia.AWindow
        Public D1_FrameHeightFree As WeltaRia.Dimension
#Region "Auto-Generated Other Information - Do Not Modify!"
        ''' <summary>
        ''' -1 marks a height that was not read: it remains when the window is Nothing or no Frame
        ''' Height dimension is found, so callers can tell a missing height from a real one.
        ''' Example: a dimension with Value 48 gives 48; no dimension gives -1.
        ''' </summary>
        Public DV1_FrameHeightValue As Single = -1
#End Region

        <WeltaRia.JitInPKCaching>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            ' Unlike the question lookups there is no parent fallback; only this window is
            ' searched, and the field is passed as the target whose content the check below
            ' inspects.
            oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
            If D1_FrameHeightFree IsNot Nothing Then
                ' The value is copied once, so later edits to the dimension are not seen by this
                ' holder.
                DV1_FrameHeightValue = D1_FrameHeightFree.Value
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' oWindow must be set before InitDimensions, which returns early on Nothing and would
            ' leave the -1 default.
            InitDimensions()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Collects the series ID, three Color / Finish questions and two Base Color questions, split
    ''' across three init methods that each read only oWindow.
    ''' </summary>
    Private Class WindowInfo_WNPC576
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_Paint As WeltaRia.Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_ExteriorColor As WeltaRia.Question
        Public QV6_ColorFinish_ExteriorColorAnswer As String
        Public Q7_ColorFinish_PaintColor As WeltaRia.Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Group3_BaseColor As WeltaRia.QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q5_BaseColor_BaseColor As WeltaRia.Question
        Public QV5_BaseColor_BaseColorAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' iSeriesID keeps its default 0 when the window is Nothing, so this field alone cannot
            ' distinguish that case from a window whose series ID is 0.
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' All three Color / Finish questions come from this one group lookup; if the group is
            ' missing, every one of them goes to the parent fallback.
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q6_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                Q7_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
            End If
            ' Each question still missing gets its own FindQuestion call, and a question already
            ' found locally is never replaced by the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One local serves as the group target for all three calls; its content between
                ' calls is never read here.
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oFoundGroup, Q2_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oFoundGroup, Q6_ColorFinish_ExteriorColor)
                End If
                If Q7_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oFoundGroup, Q7_ColorFinish_PaintColor)
                End If
            End If
            ' Each answer is copied only for its own found question, so any mix of set and Nothing
            ' answers can result.
            If Q2_ColorFinish_Paint IsNot Nothing Then
                QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_ExteriorColor IsNot Nothing Then
                QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q7_ColorFinish_PaintColor IsNot Nothing Then
                QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' InitQuestions2 fetches its group and checks the parent on its own, so it does not
            ' depend on anything InitQuestions1 set.
            Group3_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group3_BaseColor IsNot Nothing Then
                Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_BaseColor = Group3_BaseColor.Questions("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oFoundGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q5_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oFoundGroup, Q5_BaseColor_BaseColor)
                End If
            End If
            If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q5_BaseColor_BaseColor IsNot Nothing Then
                QV5_BaseColor_BaseColorAnswer = Q5_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The init methods read only oWindow and write disjoint fields, so their order does
            ' not change the result; only the assignment of oWindow has to come before them.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Caches the series ID and the exterior and interior aluminum base color questions with their
    ''' answers.
    ''' </summary>
    Private Class WindowInfo_WNPC566
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q3_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV3_BaseColor_InteriorAluminumBaseColorAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                ' Both questions come from the group fetched above; a missing group sends both to
                ' the parent fallback.
                Q3_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oFoundGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
                ' Handled separately from the exterior question, so one can come from this window
                ' while the other comes from the parent.
                If Q3_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oFoundGroup, Q3_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            ' Left Nothing when neither this window nor its parent supplied the interior question.
            If Q3_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_InteriorAluminumBaseColorAnswer = Q3_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields and InitQuestions1 are independent of each other; both need oWindow
            ' already assigned.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Caches the series ID and three Base Color questions (base, exterior aluminum and interior
    ''' aluminum) with their answers.
    ''' </summary>
    Private Class WindowInfo_WNPC565
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q4_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV4_BaseColor_InteriorAluminumBaseColorAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                ' Three lookups against the one group; when the group is Nothing, none of them run
                ' and all three are left for the parent search.
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q4_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                ' Each fallback is tried only for its own unset question, so a partial local
                ' result is completed question by question.
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oFoundGroup, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oFoundGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q4_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oFoundGroup, Q4_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' Partial results are possible. Example: Base Color found locally, Exterior found on
            ' the parent and Interior found nowhere gives QV2 and QV3 set and QV4 Nothing.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q4_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV4_BaseColor_InteriorAluminumBaseColorAnswer = Q4_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The series ID is read before the questions, but neither step uses the other's
            ' result.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Holds only the window's product type.
    ''' </summary>
    Private Class WindowInfo_WNPC567
        Public oWindow As WeltaRia.AWindow
#Region "Auto-Generated Other Information - Do Not Modify!"
        ''' <summary>
        ''' 0 is the value left when the window is Nothing; it is whatever member of the product
        ''' type enum has value 0, if any.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
#End Region

        <WeltaRia.JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' Copied once, so a later change of product type on the window is not reflected here.
            iPType = oWindow.ProductType
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Without the assignment above, InitOtherFields would return early and iPType would
            ' stay 0.
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Caches the Frame Options Color question from the Color / Finish group and its answer.
    ''' </summary>
    Private Class WindowInfo_WNPC558
        Public oWindow As WeltaRia.AWindow
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                ' The group name contains a slash and spaces; it is used as one literal, and the
                ' same literal is repeated in the parent search below.
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oFoundGroup, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            ' Stays Nothing when the question exists in neither this window nor its parent.
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The answer is captured at construction; build a new instance to see a changed
            ' answer.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Caches the Sill Finish question from the Frame group and its answer.
    ''' </summary>
    Private Class WindowInfo_WNPC559
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_SillFinish As WeltaRia.Question
        Public QV2_Frame_SillFinishAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A window without a Frame group leaves Group1_Frame Nothing and relies on the parent
            ' search for the question.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillFinish = Group1_Frame.Questions("Sill Finish")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_SillFinish Is Nothing Then
                    ' Searched on the parent only; the parent's own parents are reached only if
                    ' FindQuestion itself goes further up.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", oFoundGroup, Q2_Frame_SillFinish)
                End If
            End If
            If Q2_Frame_SillFinish IsNot Nothing Then
                QV2_Frame_SillFinishAnswer = Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Assigning the window first keeps InitQuestions1 from returning early.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Collects the series ID, the Base Color question and the Operating Panel (Exterior View)
    ''' question from the Unit Type group, each with its answer.
    ''' </summary>
    Private Class WindowInfo_WNPC560
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oFoundGroup, Q2_BaseColor_BaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' The Unit Type lookup is independent of the Base Color lookup, so a missing group
            ' here affects only Q4 and its answer.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                ' The question name includes parentheses; it is passed as one literal both here
                ' and in the parent search, and the two must stay identical.
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oFoundGroup, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                ' Left Nothing when neither window supplied the question.
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Three independent init steps; each returns early on a Nothing window, so all of them
            ' need oWindow set first.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Reads the same series ID, questions and answers as the previous holder, with identical
    ''' steps.
    ''' </summary>
    Private Class WindowInfo_WNPC561
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            ' The parent search runs only for a window with a parent and only when the local Base
            ' Color lookup missed.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oFoundGroup, Q2_BaseColor_BaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                    ' As in the previous holder, this fallback uses the same literal question name
                    ' as the local lookup.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oFoundGroup, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Order does not matter among these calls because each reads only oWindow and writes
            ' its own fields.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "Private class for window info"
    ''' <summary>
    ''' Collects the series ID, three Base Color questions and the Paint question from Color /
    ''' Finish, each with its answer, across three init methods.
    ''' </summary>
    Private Class WindowInfo_WNPC562
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q6_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV6_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group4_ColorFinish As WeltaRia.QuestionGroup
        Public Q5_ColorFinish_Paint As WeltaRia.Question
        Public QV5_ColorFinish_PaintAnswer As String

        <WeltaRia.JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                ' All three questions come from the same group; whichever are missing locally are
                ' searched on the parent one by one below.
                Q6_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oFoundGroup, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oFoundGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q6_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oFoundGroup, Q6_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            ' Each answer depends only on its own question being found, so the interior answer may
            ' be Nothing while the others are set.
            If Q6_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV6_BaseColor_InteriorAluminumBaseColorAnswer = Q6_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Fetched separately from the Base Color group, so a missing Color / Finish group
            ' affects only the Paint question.
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_Paint = Group4_ColorFinish.Questions("Paint")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_ColorFinish_Paint Is Nothing Then
                    ' The parent search is skipped when Paint was already found on this window.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oFoundGroup, Q5_ColorFinish_Paint)
                End If
            End If
            If Q5_ColorFinish_Paint IsNot Nothing Then
                QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' These steps fill disjoint fields and read only oWindow, so they could run in any
            ' order once the window is assigned.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

End Class
#End If
