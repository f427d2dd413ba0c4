' Each nested class takes one window and, when constructed, looks up named question groups,
' questions or a dimension on it. It keeps both the object references and a snapshot of each
' current answer's backend name, or of the dimension's value, in Friend fields. Questions are
' looked up by name in the window's own group first. Any question still Nothing is then searched
' for on the parent window with FindQuestion, using the same group and question names. Every
' lookup step is skipped when the window is Nothing, and the snapshots do not change when answers
' later change.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC269

        ''' <summary>
        ''' Looks up the frame options colour question in the window's "Color / Finish" group and
        ''' caches its answer. The group check guards the case where the group lookup yields
        ''' Nothing, so the question lookup is only attempted on a real group.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            ' The parent fallback runs only when this window has a parent and only for a question
            ' that the local group did not supply. A local match therefore always takes priority
            ' over one from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                ' The question field itself is passed to FindQuestion, so a match from the parent
                ' can fill it directly. The Nothing check that follows covers the case where the
                ' parent has no such question either.
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", gFound, Q2_ColorFinish_FrameOptionsColor)
            End If
            ' The answer is copied only when a question was resolved. Otherwise the answer field
            ' keeps whatever it held before, which is Nothing for a string that was never
            ' assigned.
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same local-then-parent lookup as above, here for the "Brickmould or Nail Fin" question
        ''' in the "Frame" group.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then Q4_Frame_BrickmouldorNailFin = Group3_Frame.Questions("Brickmould or Nail Fin")
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                ' gFound is a scratch variable for FindQuestion's group argument. Nothing here
                ' reads it after the call.
                If Q4_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", gFound, Q4_Frame_BrickmouldorNailFin)
            End If
            If Q4_Frame_BrickmouldorNailFin IsNot Nothing Then QV4_Frame_BrickmouldorNailFinAnswer = Q4_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same pattern for a group and question that share the name "Base Color". Both names are
        ''' passed explicitly to the parent lookup, in group-then-question order.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group5_BaseColor IsNot Nothing Then Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", gFound, Q6_BaseColor_BaseColor)
            End If
            If Q6_BaseColor_BaseColor IsNot Nothing Then QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' The window is stored before anything else because every Init method reads Me.oWindow and
        ''' exits early if it is Nothing. InitOtherFields runs before the question lookups. The
        ''' three question lookups write separate fields, so their relative order does not change
        ''' the result.
        ''' </summary>
        <JitInPKCaching()>
        Friend Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

        End Sub

    End Class

    ''' <summary>
    ''' Caches the multi-point handle type and finish questions from the window's "Hardware" group,
    ''' with the same parent fallback as the other classes.
    ''' </summary>
    Private Class WindowInfo_WNPC259

        Friend oWindow As AWindow    ' the window

        Friend Group1_Hardware As QuestionGroup
        Friend Q2_Hardware_MultiPointHandleType As Question
        ''' <summary>
        ''' Stays Nothing when neither the window nor its parent supplies the question, so readers
        ''' must allow for a missing answer.
        ''' </summary>
        Friend QV2_Hardware_MultiPointHandleTypeAnswer As String
        Friend Q3_Hardware_MultiPointHandleFinish As Question
        Friend QV3_Hardware_MultiPointHandleFinishAnswer As String

        ''' <summary>
        ''' Both questions come from one group lookup. If the group is missing, both stay Nothing
        ''' and both parent fallbacks are tried.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_MultiPointHandleType = Group1_Hardware.Questions("Multi-Point Handle Type")
                Q3_Hardware_MultiPointHandleFinish = Group1_Hardware.Questions("Multi-Point Handle Finish")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' One scratch group variable is shared by both FindQuestion calls. Its value after
                ' the first call does not affect the second, because the question field, not
                ' gFound, decides whether the call is made.
                Dim gFound As QuestionGroup = Nothing
                ' The two fallbacks are independent. One question can come from this window's
                ' group while the other comes from the parent, for example when the local group
                ' holds only the handle type.
                If Q2_Hardware_MultiPointHandleType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Type", gFound, Q2_Hardware_MultiPointHandleType)
                If Q3_Hardware_MultiPointHandleFinish Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Finish", gFound, Q3_Hardware_MultiPointHandleFinish)
            End If
            ' Each answer is read right after resolution, so it reflects the answer at
            ' construction time.
            If Q2_Hardware_MultiPointHandleType IsNot Nothing Then QV2_Hardware_MultiPointHandleTypeAnswer = Q2_Hardware_MultiPointHandleType.CurrentAnswerBackendName
            If Q3_Hardware_MultiPointHandleFinish IsNot Nothing Then QV3_Hardware_MultiPointHandleFinishAnswer = Q3_Hardware_MultiPointHandleFinish.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Construction is the only place the lookups run. Code that needs fresh answers has to
        ''' build a new instance.
        ''' </summary>
        <JitInPKCaching()>
        Friend Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Has the same fields and lookup names as the class above, one for one. A change to a group or
    ''' question name in one class is not picked up by the other.
    ''' </summary>
    Private Class WindowInfo_WNPC260

        Friend oWindow As AWindow    ' the window

        Friend Group1_Hardware As QuestionGroup
        Friend Q2_Hardware_MultiPointHandleType As Question
        Friend QV2_Hardware_MultiPointHandleTypeAnswer As String
        Friend Q3_Hardware_MultiPointHandleFinish As Question
        Friend QV3_Hardware_MultiPointHandleFinishAnswer As String

        ''' <summary>
        ''' Same two Hardware lookups with the same parent fallback. A question found locally is
        ''' never replaced by the parent's question of the same name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_MultiPointHandleType = Group1_Hardware.Questions("Multi-Point Handle Type")
                Q3_Hardware_MultiPointHandleFinish = Group1_Hardware.Questions("Multi-Point Handle Finish")
            End If
            ' When the window has no parent, questions missing from the local group simply stay
            ' Nothing, and so do their answers.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                If Q2_Hardware_MultiPointHandleType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Type", gFound, Q2_Hardware_MultiPointHandleType)
                If Q3_Hardware_MultiPointHandleFinish Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Finish", gFound, Q3_Hardware_MultiPointHandleFinish)
            End If
            If Q2_Hardware_MultiPointHandleType IsNot Nothing Then QV2_Hardware_MultiPointHandleTypeAnswer = Q2_Hardware_MultiPointHandleType.CurrentAnswerBackendName
            If Q3_Hardware_MultiPointHandleFinish IsNot Nothing Then QV3_Hardware_MultiPointHandleFinishAnswer = Q3_Hardware_MultiPointHandleFinish.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Stores the window, then runs the single lookup method.
        ''' </summary>
        <JitInPKCaching()>
        Friend Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Caches only the multi-point handle finish question from the "Hardware" group, with the same
    ''' local-then-parent search.
    ''' </summary>
    Private Class WindowInfo_WNPC263

        Friend oWindow As AWindow    ' the window

        Friend Group1_Hardware As QuestionGroup
        Friend Q2_Hardware_MultiPointHandleFinish As Question
        Friend QV2_Hardware_MultiPointHandleFinishAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' An early exit on a Nothing window leaves the group, question and answer fields all
            ' at Nothing.
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then Q2_Hardware_MultiPointHandleFinish = Group1_Hardware.Questions("Multi-Point Handle Finish")
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                ' The parent is searched only for a question the local group did not supply.
                If Q2_Hardware_MultiPointHandleFinish Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Finish", gFound, Q2_Hardware_MultiPointHandleFinish)
            End If
            If Q2_Hardware_MultiPointHandleFinish IsNot Nothing Then QV2_Hardware_MultiPointHandleFinishAnswer = Q2_Hardware_MultiPointHandleFinish.CurrentAnswerBackendName
        End Sub


        <JitInPKCaching()>
        Friend Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Caches the window's "Frame Height" dimension and its value, with no parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNPC264

        Friend oWindow As AWindow    ' the window

        Friend D1_FrameHeightFree As Dimension
        ''' <summary>
        ''' Starts at -1, and it stays -1 when the window is Nothing or no dimension is found. A
        ''' missing dimension can only be told apart from a real value when the real value is not
        ''' -1.
        ''' </summary>
        Friend DV1_FrameHeightValue As Single = -1


        ''' <summary>
        ''' Unlike the question lookups, this asks only the window itself and never its parent. A
        ''' frame height defined only on the parent leaves the value at -1.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Return
            ' The dimension field is passed straight to FindDimension. The check that follows
            ' covers the case where it is still Nothing afterwards.
            oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
            ' The value is copied once. Later edits to the dimension do not update this field.
            If D1_FrameHeightFree IsNot Nothing Then DV1_FrameHeightValue = D1_FrameHeightFree.Value
        End Sub

        <JitInPKCaching()>
        Friend Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitDimensions()

        End Sub

    End Class

    ''' <summary>
    ''' Caches three "Frame" questions and five "Color / Finish" questions with their answers. It
    ''' also carries five pairs of Boolean fields.
    ''' </summary>
    Private Class WindowInfo_WNPC249

        Friend oWindow As AWindow    ' the window

        ''' <summary>
        ''' Each pair starts with its NotSet flag True and its value False. The flag lets a reader
        ''' tell a value that was never assigned from one assigned False.
        ''' </summary>
        Friend CFNotSet_A13I510Cclp As Boolean = True
        Friend CF_A13I510Cclp As Boolean

        Friend CFNotSet_A11I482Cas As Boolean = True
        Friend CF_A11I482Cas As Boolean

        Friend CFNotSet_A11I481Cas As Boolean = True
        Friend CF_A11I481Cas As Boolean

        Friend CFNotSet_A11I483Cas As Boolean = True
        Friend CF_A11I483Cas As Boolean

        Friend CFNotSet_A11I520Cfd As Boolean = True
        Friend CF_A11I520Cfd As Boolean

        ''' <summary>
        ''' The question numbers follow the order in which the fields were declared, not their
        ''' grouping. Frame holds 2, 9 and 10, while Color / Finish holds 4 to 8, so keep the
        ''' existing names when editing.
        ''' </summary>
        Friend Group1_Frame As QuestionGroup
        Friend Q2_Frame_PVCMultipurposemoulding As Question
        Friend QV2_Frame_PVCMultipurposemouldingAnswer As String
        Friend Q9_Frame_Weatherstrip As Question
        Friend QV9_Frame_WeatherstripAnswer As String
        Friend Q10_Frame_ExteriorFrameMaterial As Question
        Friend QV10_Frame_ExteriorFrameMaterialAnswer As String

        Friend Group3_ColorFinish As QuestionGroup
        Friend Q4_ColorFinish_FrameOptionsColor As Question
        Friend QV4_ColorFinish_FrameOptionsColorAnswer As String
        Friend Q5_ColorFinish_PaintColor As Question
        Friend QV5_ColorFinish_PaintColorAnswer As String
        Friend Q6_ColorFinish_ExteriorColor As Question
        Friend QV6_ColorFinish_ExteriorColorAnswer As String
        Friend Q7_ColorFinish_ExteriorFrameStopperColor As Question
        Friend QV7_ColorFinish_ExteriorFrameStopperColorAnswer As String
        Friend Q8_ColorFinish_ExteriorFramePaintColors As Question
        Friend QV8_ColorFinish_ExteriorFramePaintColorsAnswer As String

        ''' <summary>
        ''' Resolves the three Frame questions from one group lookup, then falls back to the parent
        ''' for each one still Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q9_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
                Q10_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If
            ' The parent search uses the same "Frame" group name as the local lookup, so a parent
            ' that names the group differently will not match.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", gFound, Q2_Frame_PVCMultipurposemoulding)
                If Q9_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", gFound, Q9_Frame_Weatherstrip)
                If Q10_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", gFound, Q10_Frame_ExteriorFrameMaterial)
            End If
            ' Answers are copied only for questions that were resolved. The other answer fields
            ' stay Nothing.
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            If Q9_Frame_Weatherstrip IsNot Nothing Then QV9_Frame_WeatherstripAnswer = Q9_Frame_Weatherstrip.CurrentAnswerBackendName
            If Q10_Frame_ExteriorFrameMaterial IsNot Nothing Then QV10_Frame_ExteriorFrameMaterialAnswer = Q10_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the five Color / Finish questions the same way. Each is handled separately, so
        ''' a partial local group is completed from the parent one question at a time.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
                Q5_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q6_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
                Q7_ColorFinish_ExteriorFrameStopperColor = Group3_ColorFinish.Questions("Exterior Frame Stopper Color")
                Q8_ColorFinish_ExteriorFramePaintColors = Group3_ColorFinish.Questions("Exterior Frame Paint Colors")
            End If
            ' With no parent window, any of the five missing from the local group stays
            ' unresolved, and its answer stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                ' Every fallback is guarded on its own field, so a question found locally is never
                ' overwritten by the parent's question.
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", gFound, Q4_ColorFinish_FrameOptionsColor)
                If Q5_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", gFound, Q5_ColorFinish_PaintColor)
                If Q6_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", gFound, Q6_ColorFinish_ExteriorColor)
                If Q7_ColorFinish_ExteriorFrameStopperColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", gFound, Q7_ColorFinish_ExteriorFrameStopperColor)
                If Q8_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", gFound, Q8_ColorFinish_ExteriorFramePaintColors)
            End If
            ' Each answer is the backend name current at construction, read once here.
            If Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            If Q5_ColorFinish_PaintColor IsNot Nothing Then QV5_ColorFinish_PaintColorAnswer = Q5_ColorFinish_PaintColor.CurrentAnswerBackendName
            If Q6_ColorFinish_ExteriorColor IsNot Nothing Then QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            If Q7_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then QV7_ColorFinish_ExteriorFrameStopperColorAnswer = Q7_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
            If Q8_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then QV8_ColorFinish_ExteriorFramePaintColorsAnswer = Q8_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' The two init methods write separate fields and read only the window. Running them in the
        ''' other order would give the same result, but the window must be assigned first.
        ''' </summary>
        <JitInPKCaching()>
        Friend Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    ''' <summary>
    ''' Mirrors the class above, with the same questions and lookups. Only the names of its Boolean
    ''' pairs differ.
    ''' </summary>
    Private Class WindowInfo_WNPC250

        Friend oWindow As AWindow    ' the window

        ''' <summary>
        ''' Same convention as the other pairs: the NotSet flag starts True and the value starts
        ''' False until something assigns them.
        ''' </summary>
        Friend CFNotSet_A13I511Cclp As Boolean = True
        Friend CF_A13I511Cclp As Boolean

        Friend CFNotSet_A11I482Cas As Boolean = True
        Friend CF_A11I482Cas As Boolean

        Friend CFNotSet_A11I481Cas As Boolean = True
        Friend CF_A11I481Cas As Boolean

        Friend CFNotSet_A11I483Cas As Boolean = True
        Friend CF_A11I483Cas As Boolean

        Friend CFNotSet_A11I521Cfd As Boolean = True
        Friend CF_A11I521Cfd As Boolean

        Friend Group1_Frame As QuestionGroup
        Friend Q2_Frame_PVCMultipurposemoulding As Question
        Friend QV2_Frame_PVCMultipurposemouldingAnswer As String
        Friend Q9_Frame_Weatherstrip As Question
        Friend QV9_Frame_WeatherstripAnswer As String
        Friend Q10_Frame_ExteriorFrameMaterial As Question
        Friend QV10_Frame_ExteriorFrameMaterialAnswer As String

        Friend Group3_ColorFinish As QuestionGroup
        Friend Q4_ColorFinish_FrameOptionsColor As Question
        Friend QV4_ColorFinish_FrameOptionsColorAnswer As String
        Friend Q5_ColorFinish_PaintColor As Question
        Friend QV5_ColorFinish_PaintColorAnswer As String
        Friend Q6_ColorFinish_ExteriorColor As Question
        Friend QV6_ColorFinish_ExteriorColorAnswer As String
        Friend Q7_ColorFinish_ExteriorFrameStopperColor As Question
        Friend QV7_ColorFinish_ExteriorFrameStopperColorAnswer As String
        Friend Q8_ColorFinish_ExteriorFramePaintColors As Question
        Friend QV8_ColorFinish_ExteriorFramePaintColorsAnswer As String

        ''' <summary>
        ''' Frame group lookup with per-question parent fallback, the same as in the class above.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q9_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
                Q10_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If
            ' The parent search is skipped entirely for a top-level window, leaving any missing
            ' question Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", gFound, Q2_Frame_PVCMultipurposemoulding)
                If Q9_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", gFound, Q9_Frame_Weatherstrip)
                If Q10_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", gFound, Q10_Frame_ExteriorFrameMaterial)
            End If
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            If Q9_Frame_Weatherstrip IsNot Nothing Then QV9_Frame_WeatherstripAnswer = Q9_Frame_Weatherstrip.CurrentAnswerBackendName
            If Q10_Frame_ExteriorFrameMaterial IsNot Nothing Then QV10_Frame_ExteriorFrameMaterialAnswer = Q10_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Color / Finish lookup for the five colour questions, resolved one by one.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
                Q5_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q6_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
                Q7_ColorFinish_ExteriorFrameStopperColor = Group3_ColorFinish.Questions("Exterior Frame Stopper Color")
                Q8_ColorFinish_ExteriorFramePaintColors = Group3_ColorFinish.Questions("Exterior Frame Paint Colors")
            End If
            ' A question is looked up on the parent only when the local group lacked it, so local
            ' answers take priority.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", gFound, Q4_ColorFinish_FrameOptionsColor)
                If Q5_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", gFound, Q5_ColorFinish_PaintColor)
                If Q6_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", gFound, Q6_ColorFinish_ExteriorColor)
                If Q7_ColorFinish_ExteriorFrameStopperColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", gFound, Q7_ColorFinish_ExteriorFrameStopperColor)
                If Q8_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", gFound, Q8_ColorFinish_ExteriorFramePaintColors)
            End If
            If Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            If Q5_ColorFinish_PaintColor IsNot Nothing Then QV5_ColorFinish_PaintColorAnswer = Q5_ColorFinish_PaintColor.CurrentAnswerBackendName
            If Q6_ColorFinish_ExteriorColor IsNot Nothing Then QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            If Q7_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then QV7_ColorFinish_ExteriorFrameStopperColorAnswer = Q7_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
            If Q8_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then QV8_ColorFinish_ExteriorFramePaintColorsAnswer = Q8_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Stores the window, then resolves the Frame and Color / Finish questions in that order.
        ''' </summary>
        <JitInPKCaching()>
        Friend Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    Partial Private Class WindowInfo_WNPC251

        ''' <summary>
        ''' These Boolean fields have no paired NotSet flag here. Each starts False, so an
        ''' unassigned value reads the same as an assigned False.
        ''' </summary>
        Friend CF_A13I512Cclp As Boolean

        Friend CF_A11I482Cas As Boolean

        Friend CF_A11I481Cas As Boolean

        Friend CF_A11I483Cas As Boolean

        Friend CF_A11I522Cfd As Boolean

        ''' <summary>
        ''' Only the Frame group is looked up in this part of the class, with the same three
        ''' questions as the classes above.
        ''' </summary>
        Friend Group1_Frame As QuestionGroup
        Friend Q2_Frame_PVCMultipurposemoulding As Question
        Friend QV2_Frame_PVCMultipurposemouldingAnswer As String
        Friend Q9_Frame_Weatherstrip As Question
        Friend QV9_Frame_WeatherstripAnswer As String
        Friend Q10_Frame_ExteriorFrameMaterial As Question
        Friend QV10_Frame_ExteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' Local lookup first, then a parent search for each Frame question still Nothing. The
        ''' answers are copied only for questions that were resolved.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q9_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
                Q10_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If
            ' A window without a parent leaves unmatched questions and their answers at Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim gFound As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", gFound, Q2_Frame_PVCMultipurposemoulding)
                If Q9_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", gFound, Q9_Frame_Weatherstrip)
                If Q10_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", gFound, Q10_Frame_ExteriorFrameMaterial)
            End If
            ' Answers are snapshots taken when this method runs. Later answer changes do not reach
            ' these fields.
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            If Q9_Frame_Weatherstrip IsNot Nothing Then QV9_Frame_WeatherstripAnswer = Q9_Frame_Weatherstrip.CurrentAnswerBackendName
            If Q10_Frame_ExteriorFrameMaterial IsNot Nothing Then QV10_Frame_ExteriorFrameMaterialAnswer = Q10_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

    End Class

End Class
