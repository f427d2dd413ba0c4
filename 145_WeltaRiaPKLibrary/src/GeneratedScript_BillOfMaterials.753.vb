Imports System.Data.OleDb
Imports WeltaRia
Imports WeltaRia.ScriptUtility
Imports WeltaRia.Interface.EnterpriseAttributesInterface
Imports WeltaRia.Interface.RulesServerCommInterface
Imports WeltaRia.Interface.DesignCenterObjectsInterface
Imports WeltaRia.Interface.ClientFWObjectsInterface
Imports WeltaRia.Interface.EstimatingObjectsInterface
Imports ZALDETIA.DataServices.ParadigmPlus.ProdImgLibAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Private Class WindowInfo_WNPC194
#Region " Question Declaration "

        ''' <summary>
        ''' Initializes the <see cref="Group1_BaseColor"></see> ,
        '''  and the <see cref="Q2_BaseColor_BaseColor"></see> ,and <see cref="QV2_BaseColor_BaseColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                ' If the group lookup gives Nothing, the question stays Nothing here, and that is
                ' what sends the search on to the parent window below.
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow194 As WeltaRia.QuestionGroup = Nothing
                ' The window's own question always wins. The parent is asked only when this window
                ' has none, so a parent answer never overrides a subwindow's own answer.
                If Q2_BaseColor_BaseColor Is Nothing Then
                    ' The group and question names must match the direct lookup above, or the
                    ' fallback could find a different question than the window would. The group
                    ' passed out is held in a local that is never read, so only the question is
                    ' kept.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroupZaldetiaWindowsubWindow194, Q2_BaseColor_BaseColor)
                End If
            End If
            ' Only the direct parent is asked here. A top-level window that lacks the question
            ' ends with both the question and its answer left Nothing.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                ' The backend name is copied once, at construction. Changing the answer on the
                ' window afterwards does not update this field, so a new instance is needed to see
                ' the change.
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' This must be set before the init calls, because each of them reads it.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC179
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This is the window's SeriesID as it was at construction. It stays 0 when the window is
        ''' Nothing, because InitOtherFields exits before reading it.
        ''' </summary>
        Public iSeriesID As Int32
#Region " Question Declaration "

        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_BaseColor"></see> ,
        '''  and the <see cref="Q2_BaseColor_BaseColor"></see> ,and <see cref="QV2_BaseColor_BaseColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow179 As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    ' This fallback runs only when this window has no Base Color question of its
                    ' own. The names match the direct lookup above.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroupZaldetiaWindowsubWindow179, Q2_BaseColor_BaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                ' This stays Nothing when neither this window nor its parent has the question.
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            ' The value is copied once, so a later change to the window's series is not seen here.
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The two init steps write different fields and read nothing from each other, so
            ' swapping them gives the same result.
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC278
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This flag starts True while CF_AcI711Cs starts False. That False is only the default, so
        ''' the value means nothing until this flag has been cleared.
        ''' </summary>
        Public CFNotSet_AcI711Cs As Boolean = True
        Public CF_AcI711Cs As Boolean
#Region " Question Declaration "

        ''' <summary>
        ''' This stays Nothing when the window has no Color / Finish group, even if the question
        ''' below is then found on the parent.
        ''' </summary>
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_ColorFinish"></see> ,
        '''  and the <see cref="Q2_ColorFinish_FrameOptionsColor"></see> ,and <see cref="QV2_ColorFinish_FrameOptionsColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow278 As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' This asks the parent only when this window lacks Frame Options Color. The
                    ' group and question names must stay identical to the direct lookup above.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroupZaldetiaWindowsubWindow278, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                ' This is a snapshot of the answer at construction. It stays Nothing if no window
                ' in the lookup has the question.
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC326
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Each CFNotSet_ flag pairs with the CF_ field after it. The flag starts True and the
        ''' value starts False, so a CF_ value carries no result while its flag is still True.
        ''' </summary>
        Public CFNotSet_AcI532Cwds As Boolean = True
        Public CF_AcI532Cwds As Boolean
        Public CFNotSet_AcI439Ccomp As Boolean = True
        Public CF_AcI439Ccomp As Boolean
        Public CFNotSet_AcI439Cmag As Boolean = True
        Public CF_AcI439Cmag As Boolean
#Region " Question Declaration "

        ''' <summary>
        ''' This is this window's own Frame group, or Nothing if it has none. It stays Nothing even
        ''' when both questions below are then taken from the parent.
        ''' </summary>
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_WeatherstripColor As WeltaRia.Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Q5_Frame_Weatherstrip As WeltaRia.Question
        Public QV5_Frame_WeatherstripAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_Frame"></see> ,
        '''  the <see cref="Q2_Frame_WeatherstripColor"></see> ,and <see cref="QV2_Frame_WeatherstripColorAnswer"></see>
        ''' ,  the <see cref="Q5_Frame_Weatherstrip"></see> ,and <see cref="QV5_Frame_WeatherstripAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_WeatherstripColor = Group1_Frame.Questions.Item("Weatherstrip Color")
            End If
            ' This is a second test of the same group. If the group is Nothing, neither Frame
            ' question is read from this window.
            If Group1_Frame IsNot Nothing Then
                Q5_Frame_Weatherstrip = Group1_Frame.Questions.Item("Weatherstrip")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow326 As WeltaRia.QuestionGroup = Nothing
                ' Each question falls back on its own. Weatherstrip Color can come from this
                ' window while Weatherstrip comes from the parent, or the other way round.
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oQuestionGroupZaldetiaWindowsubWindow326, Q2_Frame_WeatherstripColor)
                End If
                If Q5_Frame_Weatherstrip Is Nothing Then
                    ' The same local is passed to both calls and is never read afterwards, so
                    ' sharing it affects neither question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", oQuestionGroupZaldetiaWindowsubWindow326, Q5_Frame_Weatherstrip)
                End If
            End If
            ' Each answer is filled only when its own question was found. One answer can be set
            ' while the other stays Nothing.
            If Q2_Frame_WeatherstripColor IsNot Nothing Then
                QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
            If Q5_Frame_Weatherstrip IsNot Nothing Then
                QV5_Frame_WeatherstripAnswer = Q5_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
        End Sub

#End Region
#Region " Question Declaration "

        ''' <summary>
        ''' This is looked up separately from Group1_Frame. The Frame group and the Color / Finish
        ''' group can each be present or absent on their own.
        ''' </summary>
        Public Group3_ColorFinish As WeltaRia.QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group3_ColorFinish"></see> ,
        '''  and the <see cref="Q4_ColorFinish_FrameOptionsColor"></see> ,and <see cref="QV4_ColorFinish_FrameOptionsColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow326 As WeltaRia.QuestionGroup = Nothing
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' This asks the parent only when this window has no Frame Options Color
                    ' question of its own.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroupZaldetiaWindowsubWindow326, Q4_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            ' The two init steps write disjoint fields, so their order does not change the result.
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC327
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This is a flag/value pair as in the other classes. While this is True, CF_AcI532Cdsw
        ''' holds only its False default.
        ''' </summary>
        Public CFNotSet_AcI532Cdsw As Boolean = True
        Public CF_AcI532Cdsw As Boolean
        Public CFNotSet_AcI439Ccomp As Boolean = True
        Public CF_AcI439Ccomp As Boolean
        Public CFNotSet_AcI439Cmag As Boolean = True
        Public CF_AcI439Cmag As Boolean
#Region " Question Declaration "

        ''' <summary>
        ''' This stays Nothing when the window lacks a Frame group, even if the questions below come
        ''' from the parent.
        ''' </summary>
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_WeatherstripColor As WeltaRia.Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Q5_Frame_Weatherstrip As WeltaRia.Question
        Public QV5_Frame_WeatherstripAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_Frame"></see> ,
        '''  the <see cref="Q2_Frame_WeatherstripColor"></see> ,and <see cref="QV2_Frame_WeatherstripColorAnswer"></see>
        ''' ,  the <see cref="Q5_Frame_Weatherstrip"></see> ,and <see cref="QV5_Frame_WeatherstripAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_WeatherstripColor = Group1_Frame.Questions.Item("Weatherstrip Color")
            End If
            If Group1_Frame IsNot Nothing Then
                Q5_Frame_Weatherstrip = Group1_Frame.Questions.Item("Weatherstrip")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow327 As WeltaRia.QuestionGroup = Nothing
                ' Each Frame question falls back independently, so the two answers can come from
                ' different windows.
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oQuestionGroupZaldetiaWindowsubWindow327, Q2_Frame_WeatherstripColor)
                End If
                If Q5_Frame_Weatherstrip Is Nothing Then
                    ' The shared local is only passed in and never read, so reusing it here has no
                    ' effect on either question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", oQuestionGroupZaldetiaWindowsubWindow327, Q5_Frame_Weatherstrip)
                End If
            End If
            If Q2_Frame_WeatherstripColor IsNot Nothing Then
                QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
            If Q5_Frame_Weatherstrip IsNot Nothing Then
                QV5_Frame_WeatherstripAnswer = Q5_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
        End Sub

#End Region
#Region " Question Declaration "

        Public Group3_ColorFinish As WeltaRia.QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group3_ColorFinish"></see> ,
        '''  and the <see cref="Q4_ColorFinish_FrameOptionsColor"></see> ,and <see cref="QV4_ColorFinish_FrameOptionsColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow327 As WeltaRia.QuestionGroup = Nothing
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' This fallback applies only when this window itself has no Frame Options
                    ' Color question.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroupZaldetiaWindowsubWindow327, Q4_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then
                ' This stays Nothing when neither this window nor its parent has the question.
                QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC330
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This class does no question lookups. It carries only the window and two flag/value
        ''' pairs, and each flag starts True while its value sits at the False default.
        ''' </summary>
        Public CFNotSet_AcI907Cmts As Boolean = True
        Public CF_AcI907Cmts As Boolean
        Public CFNotSet_AcI907Cpts As Boolean = True
        Public CF_AcI907Cpts As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Nothing is read from the window here, so a Nothing window is accepted without error.
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC271
        Public oWindow As WeltaRia.AWindow
#Region " Question Declaration "

        ''' <summary>
        ''' This stays Nothing when the window has no Color / Finish group. The question below may
        ''' still be filled from the parent.
        ''' </summary>
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_Color As WeltaRia.Question
        Public QV2_ColorFinish_ColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_ColorFinish"></see> ,
        '''  and the <see cref="Q2_ColorFinish_Color"></see> ,and <see cref="QV2_ColorFinish_ColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Color = Group1_ColorFinish.Questions.Item("Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow271 As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_Color Is Nothing Then
                    ' The parent is asked only when this window has no Color question of its own.
                    ' The names must match the direct lookup above.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Color", oQuestionGroupZaldetiaWindowsubWindow271, Q2_ColorFinish_Color)
                End If
            End If
            If Q2_ColorFinish_Color IsNot Nothing Then
                ' The answer is copied once at construction and is Nothing if no window in the
                ' lookup has the question.
                QV2_ColorFinish_ColorAnswer = Q2_ColorFinish_Color.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC272
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This stays 0 when the window is Nothing, because InitOtherFields exits before reading
        ''' ProductType.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
#Region " Question Declaration "

        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As WeltaRia.Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_DoorPanel"></see> ,
        '''  and the <see cref="Q2_DoorPanel_GlassMoulding"></see> ,and <see cref="QV2_DoorPanel_GlassMouldingAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            ' The Door Panel and Sidelite Panel groups are looked up independently. A window can
            ' yield one moulding answer and not the other.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions.Item("Glass Moulding")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow272 As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_GlassMoulding Is Nothing Then
                    ' This fallback runs only when the window lacks Glass Moulding itself.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", oQuestionGroupZaldetiaWindowsubWindow272, Q2_DoorPanel_GlassMoulding)
                End If
            End If
            If Q2_DoorPanel_GlassMoulding IsNot Nothing Then
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If
        End Sub

#End Region
#Region " Question Declaration "

        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group3_SidelitePanel"></see> ,
        '''  and the <see cref="Q4_SidelitePanel_SideliteGlassMoulding"></see> ,and <see cref="QV4_SidelitePanel_SideliteGlassMouldingAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            ' This is separate from the Door Panel lookup. A window missing this group sends only
            ' the sidelite moulding question to the parent.
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions.Item("Sidelite Glass Moulding")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow272 As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                    ' The parent is asked only when this window has no Sidelite Glass Moulding
                    ' question of its own.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", oQuestionGroupZaldetiaWindowsubWindow272, Q4_SidelitePanel_SideliteGlassMoulding)
                End If
            End If
            If Q4_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                ' This stays Nothing when neither this window nor its parent has the question.
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            ' The value is copied once. Later changes to the window's product type are not seen by
            ' this instance.
            Me.iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            ' The question steps do not read iPType, so running InitOtherFields first is not
            ' required by this code.
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC274
        Public oWindow As WeltaRia.AWindow
#Region " Question Declaration "

        Public Group1_Frame As WeltaRia.QuestionGroup
        ''' <summary>
        ''' This is filled from this window first, then from the parent window when the window's
        ''' Frame group lacks this question.
        ''' </summary>
        Public Q2_Frame_HandicappedSillDepth As WeltaRia.Question
        Public QV2_Frame_HandicappedSillDepthAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_Frame"></see> ,
        '''  and the <see cref="Q2_Frame_HandicappedSillDepth"></see> ,and <see cref="QV2_Frame_HandicappedSillDepthAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_HandicappedSillDepth = Group1_Frame.Questions.Item("Handicapped Sill Depth")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow274 As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_HandicappedSillDepth Is Nothing Then
                    ' The names must match the direct lookup above, or the fallback could return a
                    ' different question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Handicapped Sill Depth", oQuestionGroupZaldetiaWindowsubWindow274, Q2_Frame_HandicappedSillDepth)
                End If
            End If
            If Q2_Frame_HandicappedSillDepth IsNot Nothing Then
                ' This is the backend answer name at construction, or Nothing if no window in the
                ' lookup has the question.
                QV2_Frame_HandicappedSillDepthAnswer = Q2_Frame_HandicappedSillDepth.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC277
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This starts True while CF_AcI712Cs starts False. The False is only a default until this
        ''' flag is cleared.
        ''' </summary>
        Public CFNotSet_AcI712Cs As Boolean = True
        Public CF_AcI712Cs As Boolean
#Region " Question Declaration "

        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_ColorFinish"></see> ,
        '''  and the <see cref="Q2_ColorFinish_FrameOptionsColor"></see> ,and <see cref="QV2_ColorFinish_FrameOptionsColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow277 As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' The parent is asked only when this window has no Frame Options Color
                    ' question of its own.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroupZaldetiaWindowsubWindow277, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                ' This stays Nothing if the question is found on neither window.
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC266
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and its CF_ value starts False. A CF_ value holds no
        ''' result until its flag is cleared.
        ''' </summary>
        Public CFNotSet_IsSFrameInTrackpoint As Boolean = True
        Public CF_IsSFrameInTrackpoint As Boolean
        Public CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean = True
        Public CF_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Nothing is read from the window here, so a Nothing window is accepted.
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC267
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This is the text form of BaseProductType, so checks against it are string comparisons.
        ''' It stays Nothing when the window is Nothing.
        ''' </summary>
        Public sBasePType As String
#Region " Question Declaration "

        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_ColorFinish"></see> ,
        '''  and the <see cref="Q2_ColorFinish_FrameOptionsColor"></see> ,and <see cref="QV2_ColorFinish_FrameOptionsColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow267 As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' This fallback runs only when the window itself has no Frame Options Color
                    ' question.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroupZaldetiaWindowsubWindow267, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region
#Region " Question Declaration "

        Public Group3_Frame As WeltaRia.QuestionGroup
        Public Q4_Frame_BrickmouldorNailFin As WeltaRia.Question
        Public QV4_Frame_BrickmouldorNailFinAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group3_Frame"></see> ,
        '''  and the <see cref="Q4_Frame_BrickmouldorNailFin"></see> ,and <see cref="QV4_Frame_BrickmouldorNailFinAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group3_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group3_Frame IsNot Nothing Then
                ' The Frame group is looked up on its own. A window can have Color / Finish and
                ' lack Frame, or the other way round.
                Q4_Frame_BrickmouldorNailFin = Group3_Frame.Questions.Item("Brickmould or Nail Fin")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow267 As WeltaRia.QuestionGroup = Nothing
                If Q4_Frame_BrickmouldorNailFin Is Nothing Then
                    ' The parent is asked only when this window has no Brickmould or Nail Fin
                    ' question of its own.
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroupZaldetiaWindowsubWindow267, Q4_Frame_BrickmouldorNailFin)
                End If
            End If
            If Q4_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV4_Frame_BrickmouldorNailFinAnswer = Q4_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

#End Region
#Region " Question Declaration "

        Public Group5_BaseColor As WeltaRia.QuestionGroup
        Public Q6_BaseColor_BaseColor As WeltaRia.Question
        Public QV6_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group5_BaseColor"></see> ,
        '''  and the <see cref="Q6_BaseColor_BaseColor"></see> ,and <see cref="QV6_BaseColor_BaseColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group5_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group5_BaseColor IsNot Nothing Then
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions.Item("Base Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow267 As WeltaRia.QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then
                    ' The same fallback rule applies here: the window's own Base Color question is
                    ' preferred over the parent's.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroupZaldetiaWindowsubWindow267, Q6_BaseColor_BaseColor)
                End If
            End If
            If Q6_BaseColor_BaseColor IsNot Nothing Then
                ' This stays Nothing when no window in the lookup has a Base Color question.
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            ' ToString is taken once at construction, so later changes to the base product type
            ' are not reflected.
            Me.sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' None of the question steps reads sBasePType, so the order of these calls does not
            ' change any field.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowInfo_WNPC268
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This is the text form of BaseProductType. It stays Nothing when the window is Nothing.
        ''' </summary>
        Public sBasePType As String
#Region " Question Declaration "

        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group1_ColorFinish"></see> ,
        '''  and the <see cref="Q2_ColorFinish_FrameOptionsColor"></see> ,and <see cref="QV2_ColorFinish_FrameOptionsColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow268 As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    ' This fallback runs only when the window has no Frame Options Color question
                    ' of its own.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQuestionGroupZaldetiaWindowsubWindow268, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region
#Region " Question Declaration "

        Public Group3_Frame As WeltaRia.QuestionGroup
        Public Q4_Frame_BrickmouldorNailFin As WeltaRia.Question
        Public QV4_Frame_BrickmouldorNailFinAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group3_Frame"></see> ,
        '''  and the <see cref="Q4_Frame_BrickmouldorNailFin"></see> ,and <see cref="QV4_Frame_BrickmouldorNailFinAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group3_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_BrickmouldorNailFin = Group3_Frame.Questions.Item("Brickmould or Nail Fin")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow268 As WeltaRia.QuestionGroup = Nothing
                If Q4_Frame_BrickmouldorNailFin Is Nothing Then
                    ' The parent is asked only when this window lacks Brickmould or Nail Fin.
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroupZaldetiaWindowsubWindow268, Q4_Frame_BrickmouldorNailFin)
                End If
            End If
            If Q4_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV4_Frame_BrickmouldorNailFinAnswer = Q4_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

#End Region
#Region " Question Declaration "

        Public Group5_BaseColor As WeltaRia.QuestionGroup
        Public Q6_BaseColor_BaseColor As WeltaRia.Question
        Public QV6_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Initializes the <see cref="Group5_BaseColor"></see> ,
        '''  and the <see cref="Q6_BaseColor_BaseColor"></see> ,and <see cref="QV6_BaseColor_BaseColorAnswer"></see>.
        ''' </summary> 
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Group5_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group5_BaseColor IsNot Nothing Then
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions.Item("Base Color")
            End If
            'Check if current window is a subwindow.
            If oWindow.ParentWindow IsNot Nothing Then
                'This window is a subwindow.
                Dim oQuestionGroupZaldetiaWindowsubWindow268 As WeltaRia.QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then
                    ' The window's own Base Color question takes precedence, and the parent is
                    ' asked only if it is missing.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQuestionGroupZaldetiaWindowsubWindow268, Q6_BaseColor_BaseColor)
                End If
            End If
            If Q6_BaseColor_BaseColor IsNot Nothing Then
                ' This stays Nothing if neither this window nor its parent has the question.
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            ' The value is copied once. Later changes to the window's base product type are not
            ' seen here.
            Me.sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub

    End Class
    ''' <summary>
    ''' Class meant to use as a sort of "struct" for storing a window and some questions 
    ''' and answers defined in the calig.zaldetia sections.  Sections in this file currently 
    ''' deal with windows of more than one product type and/or series and therefore the 
    ''' desired definition could be ambiguous depending on how a "reference window" is 
    ''' chosen.  This class primary purpose is to enable use of existing/new jit caching variables.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Private Class WindowInfo_WNPC269
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' This is filled by InitOtherFields from BaseProductType as text. It stays Nothing when
        ''' the window is Nothing.
        ''' </summary>
        Public sBasePType As String
#Region " Question Declaration "

        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        Public Group3_Frame As WeltaRia.QuestionGroup
        Public Q4_Frame_BrickmouldorNailFin As WeltaRia.Question
        Public QV4_Frame_BrickmouldorNailFinAnswer As String

        Public Group5_BaseColor As WeltaRia.QuestionGroup
        Public Q6_BaseColor_BaseColor As WeltaRia.Question
        Public QV6_BaseColor_BaseColorAnswer As String

#End Region

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            ' This is a snapshot taken at the time of the call. Later changes to the window are
            ' not seen.
            Me.sBasePType = oWindow.BaseProductType.ToString()
        End Sub

    End Class
End Class
