' Each nested class takes a snapshot of one window's configuration answers for bill-of-materials
' logic. Its constructor stores the AWindow and then runs one or more Init routines. These look up
' named question groups and questions and copy each found question's CurrentAnswerBackendName into
' a string field. A lookup tries the window's own QuestionGroups first; if a question is still
' Nothing and the window has a ParentWindow, it asks the parent through FindQuestion with the same
' group and question names. Some classes also copy the window's SeriesID into iSeriesID, and all
' answers are read once, at construction time.
#Region "Option Explicit and Imports..."
Option Explicit On

Imports System
Imports System.Math
Imports WeltaRia.DataAccessGlobals
Imports WeltaRia.PKGlobals
#End Region

#Region "WindowBOMLogic_LineItem_candidates class..."
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    Partial Private Class WindowInfo_WNPC12

        ''' <summary>
        ''' These three flags start out True on every new instance, and no constructor or Init
        ''' routine in this class changes them, so any reader sees True until other code sets them.
        ''' </summary>
        Public CFNotSet_AcI439Cfx As Boolean = True
        Public CFNotSet_AcI439Ccomp As Boolean = True
        Public CFNotSet_AcI439Cmag As Boolean = True

        ''' <summary>
        ''' Looks up the two Frame questions on this window, then asks the parent window for
        ''' whichever one is still Nothing, and finally copies each found question's backend answer
        ''' name. A question found on neither window leaves its answer field as it was.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            ' Group1_Frame keeps whatever the window's own collection returns and is never
            ' replaced by the parent's group. It can therefore stay Nothing even when both
            ' questions are later found on the parent.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_WeatherstripColor = Group1_Frame.Questions("Weatherstrip Color")
                Q5_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
            End If
            ' The parent is asked only for questions the window did not supply itself, so an
            ' answer held on the window takes precedence over the parent's answer to the same
            ' question.
            If (oWindow.ParentWindow IsNot Nothing) Then

                ' oQG is a shared scratch variable passed to every FindQuestion call in this
                ' block. Its value is dropped when the block ends; only the question variable is
                ' read afterward.
                Dim oQG As QuestionGroup = Nothing

                If (Q2_Frame_WeatherstripColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oQG, Q2_Frame_WeatherstripColor)
                If (Q5_Frame_Weatherstrip Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", oQG, Q5_Frame_Weatherstrip)

            End If
            ' Answers are read only after both the local lookup and the parent lookup have run, so
            ' a question found only on the parent still fills its answer field here.
            If (Q2_Frame_WeatherstripColor IsNot Nothing) Then QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            If (Q5_Frame_Weatherstrip IsNot Nothing) Then QV5_Frame_WeatherstripAnswer = Q5_Frame_Weatherstrip.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Uses the same local-then-parent pattern for Frame Options Color in the Color / Finish
        ''' group. Apart from reading oWindow, it shares no fields with InitQuestions1.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Group3_ColorFinish IsNot Nothing) Then
                Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q4_ColorFinish_FrameOptionsColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQG, Q4_ColorFinish_FrameOptionsColor)

            End If
            If (Q4_ColorFinish_FrameOptionsColor IsNot Nothing) Then QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' oWindow must be assigned before the Init calls, because each Init routine returns
        ''' immediately when oWindow is Nothing. The two routines write disjoint fields, so swapping
        ''' their order would not change the result.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    ''' <summary>
    ''' Takes a snapshot of the Sill Type and Base Jamb Depth answers from the Frame group. A single
    ''' Init routine handles both questions.
    ''' </summary>
    Private Class WindowInfo_WNPC14

        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        ''' <summary>
        ''' Receives Sill Type's CurrentAnswerBackendName once, at construction. Like every String
        ''' field, it stays Nothing when the window is Nothing or when neither the window nor its
        ''' parent yields the question.
        ''' </summary>
        Public QV2_Frame_SillTypeAnswer As String
        Public Q3_Frame_BaseJambDepth As Question
        Public QV3_Frame_BaseJambDepthAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q3_Frame_BaseJambDepth = Group1_Frame.Questions("Base Jamb Depth")
            End If
            ' Each question falls back on its own, so Sill Type can come from the window while
            ' Base Jamb Depth comes from the parent.
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q2_Frame_SillType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQG, Q2_Frame_SillType)
                If (Q3_Frame_BaseJambDepth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oQG, Q3_Frame_BaseJambDepth)

            End If
            If (Q2_Frame_SillType IsNot Nothing) Then QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            If (Q3_Frame_BaseJambDepth IsNot Nothing) Then QV3_Frame_BaseJambDepthAnswer = Q3_Frame_BaseJambDepth.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' With only one Init routine, construction is simply storing oWindow and then making a
        ''' single lookup pass.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Gathers four sill-related answers from the Frame group and Standard Glazing Type from the
    ''' Door Panel group. The lookups are split across two Init routines, one per group.
    ''' </summary>
    Private Class WindowInfo_WNPC15

        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillFinish As Question
        Public QV2_Frame_SillFinishAnswer As String
        Public Q3_Frame_SillType As Question
        Public QV3_Frame_SillTypeAnswer As String
        Public Q4_Frame_BaseSillDepth As Question
        Public QV4_Frame_BaseSillDepthAnswer As String
        Public Q5_Frame_SillDepth As Question
        Public QV5_Frame_SillDepthAnswer As String
        Public Group6_DoorPanel As QuestionGroup
        Public Q7_DoorPanel_StandardGlazingType As Question
        Public QV7_DoorPanel_StandardGlazingTypeAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            ' All four questions are read from one Frame group lookup. If the window has no Frame
            ' group, all four questions go to the parent lookup below.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_SillFinish = Group1_Frame.Questions("Sill Finish")
                Q3_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q4_Frame_BaseSillDepth = Group1_Frame.Questions("Base Sill Depth")
                Q5_Frame_SillDepth = Group1_Frame.Questions("Sill Depth")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                ' Each Frame question gets its own parent search. A question already resolved on
                ' the window is skipped, even if the parent also carries it.
                If (Q2_Frame_SillFinish Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", oQG, Q2_Frame_SillFinish)
                If (Q3_Frame_SillType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQG, Q3_Frame_SillType)
                If (Q4_Frame_BaseSillDepth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Base Sill Depth", oQG, Q4_Frame_BaseSillDepth)
                If (Q5_Frame_SillDepth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", oQG, Q5_Frame_SillDepth)

            End If
            ' The four answer reads are independent: one missing question does not stop the others
            ' from being copied.
            If (Q2_Frame_SillFinish IsNot Nothing) Then QV2_Frame_SillFinishAnswer = Q2_Frame_SillFinish.CurrentAnswerBackendName
            If (Q3_Frame_SillType IsNot Nothing) Then QV3_Frame_SillTypeAnswer = Q3_Frame_SillType.CurrentAnswerBackendName
            If (Q4_Frame_BaseSillDepth IsNot Nothing) Then QV4_Frame_BaseSillDepthAnswer = Q4_Frame_BaseSillDepth.CurrentAnswerBackendName
            If (Q5_Frame_SillDepth IsNot Nothing) Then QV5_Frame_SillDepthAnswer = Q5_Frame_SillDepth.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            ' Door Panel is looked up apart from Frame. A window without a Door Panel group can
            ' still supply the Frame answers gathered in InitQuestions1, and the reverse also
            ' holds.
            Group6_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Group6_DoorPanel IsNot Nothing) Then
                Q7_DoorPanel_StandardGlazingType = Group6_DoorPanel.Questions("Standard Glazing Type")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q7_DoorPanel_StandardGlazingType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oQG, Q7_DoorPanel_StandardGlazingType)

            End If
            If (Q7_DoorPanel_StandardGlazingType IsNot Nothing) Then QV7_DoorPanel_StandardGlazingTypeAnswer = Q7_DoorPanel_StandardGlazingType.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Stores the window first, then fills the Frame fields and the Door Panel fields. The two
        ''' passes write disjoint fields.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    ''' <summary>
    ''' Copies SeriesID next to a single Base Color answer. WNPC616 and WNPC615 below declare the
    ''' same fields and do the same lookups.
    ''' </summary>
    Private Class WindowInfo_WNPC614

        Public oWindow As AWindow

        ''' <summary>
        ''' An Integer, so it starts at 0. It stays 0 when the window is Nothing, because
        ''' InitOtherFields exits before it reads SeriesID.
        ''' </summary>
        Public iSeriesID As Integer

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Reads data that does not come from the question groups. It is kept separate from
        ''' InitQuestions1, so each routine makes its own Nothing check on the window.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            ' The group and the question are both named Base Color, so the local lookups and the
            ' parent FindQuestion call each pass that same string twice.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQG, Q2_BaseColor_BaseColor)

            End If
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 write disjoint fields. The one ordering rule is that
        ''' oWindow is assigned before either of them runs.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Collects Exterior Aluminum Base Color from the Base Color group, plus Paint and Exterior
    ''' Color from Color / Finish. WNPC611 below does the same lookups into fields with the same
    ''' names.
    ''' </summary>
    Private Class WindowInfo_WNPC610

        Public oWindow As AWindow
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            ' Base Color is looked up on the window only. When the question is found through the
            ' parent, Group1_BaseColor keeps the window's result, which may be Nothing.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQG, Q2_BaseColor_ExteriorAluminumBaseColor)

            End If
            If (Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing) Then QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            ' Paint and Exterior Color share this one group lookup, yet each can fall back to the
            ' parent separately when the window lacks it.
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Group3_ColorFinish IsNot Nothing) Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
                Q5_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q4_ColorFinish_Paint Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQG, Q4_ColorFinish_Paint)
                If (Q5_ColorFinish_ExteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oQG, Q5_ColorFinish_ExteriorColor)

            End If
            If (Q4_ColorFinish_Paint IsNot Nothing) Then QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            If (Q5_ColorFinish_ExteriorColor IsNot Nothing) Then QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Runs the Base Color pass and then the Color / Finish pass. The passes write disjoint
        ''' fields, so only the earlier assignment of oWindow constrains the order.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    ''' <summary>
    ''' Has the same fields and lookup order as WNPC610. The two classes are separate types, though,
    ''' so editing a question name in one leaves the other unchanged.
    ''' </summary>
    Private Class WindowInfo_WNPC611

        Public oWindow As AWindow
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            ' If this group is missing on the window, the Exterior Aluminum Base Color question
            ' falls through to the parent search below.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQG, Q2_BaseColor_ExteriorAluminumBaseColor)

            End If
            If (Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing) Then QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            ' Both Color / Finish questions depend on this one group result; when it is Nothing,
            ' each question is sought on the parent instead.
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Group3_ColorFinish IsNot Nothing) Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
                Q5_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q4_ColorFinish_Paint Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQG, Q4_ColorFinish_Paint)
                If (Q5_ColorFinish_ExteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oQG, Q5_ColorFinish_ExteriorColor)

            End If
            If (Q4_ColorFinish_Paint IsNot Nothing) Then QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            If (Q5_ColorFinish_ExteriorColor IsNot Nothing) Then QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Stores the window, then makes two independent lookup passes over disjoint fields.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    ''' <summary>
    ''' Reads only the Jamb Width answer from the Frame group, with the same parent fallback as the
    ''' other classes.
    ''' </summary>
    Private Class WindowInfo_WNPC613

        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                ' This runs only when the window has a parent and its own Frame group gave no Jamb
                ' Width. Otherwise the answer field is filled from the local question, or left
                ' Nothing.
                If (Q2_Frame_JambWidth Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQG, Q2_Frame_JambWidth)

            End If
            If (Q2_Frame_JambWidth IsNot Nothing) Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Has the same SeriesID and Base Color fields and lookups as WNPC614, as a separate type.
    ''' </summary>
    Private Class WindowInfo_WNPC616

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            ' When the window is present, SeriesID is copied here before any question lookup runs.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                ' The fallback passes the same Base Color string as both the group name and the
                ' question name, matching the local lookup above.
                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQG, Q2_BaseColor_BaseColor)

            End If
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            ' InitOtherFields runs first, but it shares no fields with InitQuestions1, so it does
            ' not depend on that order.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Another snapshot of SeriesID plus a single Base Color answer, declared and filled the same
    ''' way as WNPC614.
    ''' </summary>
    Private Class WindowInfo_WNPC615

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            ' iSeriesID keeps its default of 0 if oWindow was Nothing, since the guard above exits
            ' before this read.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q2_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQG, Q2_BaseColor_BaseColor)

            End If
            ' QV2_BaseColor_BaseColorAnswer stays Nothing when neither the window nor its parent
            ' has a Base Color question.
            If (Q2_BaseColor_BaseColor IsNot Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class

    ''' <summary>
    ''' Has the most fields in this document: SeriesID plus seven answers from four groups, with a
    ''' separate Init routine for each group.
    ''' </summary>
    Private Class WindowInfo_WNPC606

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_SliderScreenColor As Question
        Public QV2_Screen_SliderScreenColorAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String
        ''' <summary>
        ''' The numeric prefixes count groups and questions together, in one sequence per class. For
        ''' example, Q7 and Q8 sit in Color / Finish (Group3) even though Group5 comes before them
        ''' numerically, and Q11 belongs to Base Color (Group5).
        ''' </summary>
        Public Q7_ColorFinish_PaintColor As Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Q8_ColorFinish_ExteriorColor As Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q12_ColorFinish_InteriorColor As Question
        Public QV12_ColorFinish_InteriorColorAnswer As String
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV6_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q11_BaseColor_InteriorAluminumBaseColor As Question
        Public QV11_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group9_Frame As QuestionGroup
        Public Q10_Frame_CompleteDoor As Question
        Public QV10_Frame_CompleteDoorAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Group1_Screen IsNot Nothing) Then
                ' The question name ends with a space, and the parent fallback below passes the
                ' identical string, so both lookups search for exactly the same spelling.
                Q2_Screen_SliderScreenColor = Group1_Screen.Questions("Slider Screen Color ")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q2_Screen_SliderScreenColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", oQG, Q2_Screen_SliderScreenColor)

            End If
            If (Q2_Screen_SliderScreenColor IsNot Nothing) Then QV2_Screen_SliderScreenColorAnswer = Q2_Screen_SliderScreenColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            ' Four Color / Finish questions share this one group lookup. Each one still gets its
            ' own parent fallback below when the window lacks it.
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If (Group3_ColorFinish IsNot Nothing) Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
                Q7_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q8_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
                Q12_ColorFinish_InteriorColor = Group3_ColorFinish.Questions("Interior Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q4_ColorFinish_Paint Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQG, Q4_ColorFinish_Paint)
                If (Q7_ColorFinish_PaintColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oQG, Q7_ColorFinish_PaintColor)
                If (Q8_ColorFinish_ExteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oQG, Q8_ColorFinish_ExteriorColor)
                If (Q12_ColorFinish_InteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", oQG, Q12_ColorFinish_InteriorColor)

            End If
            ' The answers are copied one by one, so Paint Color can be filled while Paint stays
            ' Nothing, or the other way round.
            If (Q4_ColorFinish_Paint IsNot Nothing) Then QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            If (Q7_ColorFinish_PaintColor IsNot Nothing) Then QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
            If (Q8_ColorFinish_ExteriorColor IsNot Nothing) Then QV8_ColorFinish_ExteriorColorAnswer = Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            If (Q12_ColorFinish_InteriorColor IsNot Nothing) Then QV12_ColorFinish_InteriorColorAnswer = Q12_ColorFinish_InteriorColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Exit Sub

            ' Both aluminum base color questions come from this one Base Color group and fall back
            ' to the parent independently.
            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If (Group5_BaseColor IsNot Nothing) Then
                Q6_BaseColor_ExteriorAluminumBaseColor = Group5_BaseColor.Questions("Exterior Aluminum Base Color")
                Q11_BaseColor_InteriorAluminumBaseColor = Group5_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q6_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQG, Q6_BaseColor_ExteriorAluminumBaseColor)
                If (Q11_BaseColor_InteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oQG, Q11_BaseColor_InteriorAluminumBaseColor)

            End If
            If (Q6_BaseColor_ExteriorAluminumBaseColor IsNot Nothing) Then QV6_BaseColor_ExteriorAluminumBaseColorAnswer = Q6_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If (Q11_BaseColor_InteriorAluminumBaseColor IsNot Nothing) Then QV11_BaseColor_InteriorAluminumBaseColorAnswer = Q11_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions4()
            If (oWindow Is Nothing) Then Exit Sub

            ' Frame is looked up here, in the last Init routine, and stored as Group9_Frame. No
            ' earlier routine in this class reads or writes that field.
            Group9_Frame = oWindow.QuestionGroups("Frame")
            If (Group9_Frame IsNot Nothing) Then
                Q10_Frame_CompleteDoor = Group9_Frame.Questions("Complete Door")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then

                Dim oQG As QuestionGroup = Nothing

                If (Q10_Frame_CompleteDoor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oQG, Q10_Frame_CompleteDoor)

            End If
            If (Q10_Frame_CompleteDoor IsNot Nothing) Then QV10_Frame_CompleteDoorAnswer = Q10_Frame_CompleteDoor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Runs InitOtherFields and then the four question routines in turn. They write disjoint
        ''' fields, so assigning oWindow first is the only step whose order matters.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()

        End Sub

    End Class

    Partial Private Class WindowInfo_WNPC607

        ''' <summary>
        ''' Holds the window, under the same field name the other snapshot classes use.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' iSeriesID is an Integer, so it reads 0 until something assigns it.
        ''' </summary>
        Public iSeriesID As Integer

    End Class

End Class
#End Region
