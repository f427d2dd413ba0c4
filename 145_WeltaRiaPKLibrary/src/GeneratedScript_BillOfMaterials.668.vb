' Gathers per-window values into small private holder classes, each built from one AWindow and
' exposing what it read as public fields. InitOtherFields copies plain window properties such as
' SeriesID or BaseProductType. Each InitQuestions method looks up named questions in a named
' question group on the window, asks the parent window's FindQuestion for any question still
' missing, and then copies that question's current backend answer name or float value. A
' constructor runs its Init methods once, so the fields are a snapshot of the window at that
' moment. A null window leaves every field at its declared default.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE349
        ''' <summary>
        ''' Starts True, and nothing in this class changes it; any later value comes from whatever
        ''' code holds the instance.
        ''' </summary>
        Public CFNotSet_ICAP887 As Boolean = True

        ''' <summary>
        ''' Only stores the window; unlike the other holders, this constructor reads no values from
        ''' it.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of the window's series ID and of the Frame group's Complete Door answer, built
    ''' entirely in the constructor.
    ''' </summary>
    Private Class WindowInfo_WNPE362
        ''' <summary>
        ''' Set only by the constructor. While it is Nothing, every Init method returns at once, so
        ''' iSeriesID stays 0 and all question fields stay Nothing.
        ''' </summary>
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer

        '>> Instance fields for setup questions
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CompleteDoor As Question
        ''' <summary>
        ''' Copy of the question's CurrentAnswerBackendName, taken once in InitQuestions1. It stays
        ''' Nothing when the question is found on neither window, and it does not follow later
        ''' changes to the answer.
        ''' </summary>
        Public QV2_Frame_CompleteDoorAnswer As String
        ''' <summary>
        ''' Reads SeriesID once; with a null window the field keeps its default of 0.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves the question in three steps: a local lookup in the window's own Frame group, a
        ''' fallback to the parent window if that left the field Nothing, then one read of the
        ''' answer if either step found the question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The null check that follows shows this lookup may yield Nothing. In that case the
            ' local question lookup is skipped and only the parent can supply the question.
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
            End If


            ' The parent is asked only about questions that are still Nothing after the local
            ' lookup, so a question present on this window is never replaced by the parent's copy.
            If Not oWindow.ParentWindow Is Nothing Then
                ' This local only fills FindQuestion's group slot and is never read, so
                ' Group1_Frame holds just this window's own group, even when the question came
                ' from the parent.
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_Frame_CompleteDoor Is Nothing Then
                    ' The field itself is handed to FindQuestion so that it can be filled in. The
                    ' null check below then decides whether an answer gets read.
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Group, Me.Q2_Frame_CompleteDoor)
                End If
            End If


            ' The answer is read only after both lookups, so a question found on either window
            ' supplies the snapshot.
            If Not Me.Q2_Frame_CompleteDoor Is Nothing Then
                Me.QV2_Frame_CompleteDoorAnswer = Me.Q2_Frame_CompleteDoor.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' The two Init calls set unrelated fields, so their order does not change the result. Both
        ''' are private and run only here, once per instance.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            '>> Initialize all initialization methods here
        End Sub
    End Class
    ''' <summary>
    ''' Holds just the window and its series ID. The same shape appears in WindowInfo_WNPE355, 360,
    ''' 359, 347, 351 and 358.
    ''' </summary>
    Private Class WindowInfo_WNPE363
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' A null window is accepted; InitOtherFields then returns early and iSeriesID remains 0.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

            '>> Initialize all initialization methods here
        End Sub
    End Class
    ''' <summary>
    ''' Reads only the Frame group's Other Jamb Extension Width answer. It has no InitOtherFields,
    ''' so it carries no series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE364
        Public oWindow As AWindow
        '>> Instance fields for setup questions
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_OtherJambExtensionWidth As Question
        Public QV2_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary>
        ''' Same local lookup, parent fallback and answer read as the other Frame holders, applied
        ''' to a single question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group, Me.Q2_Frame_OtherJambExtensionWidth)
                End If
            End If
            If Not Me.Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                Me.QV2_Frame_OtherJambExtensionWidthAnswer = Me.Q2_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Calls only InitQuestions1, because this holder keeps no plain window properties.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            '>> Initialize all initialization methods here   
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures three Glass answers and the Garden group's Door Model answer, split across two Init
    ''' methods, one per question group, plus the series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE356
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer

        '>> Instance fields for setup questions
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_ExteriorPanelGlassType As Question
        Public QV3_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q4_Glass_InteriorPanelGlassType As Question
        Public QV4_Glass_InteriorPanelGlassTypeAnswer As String
        Public Group5_Garden As QuestionGroup
        Public Q6_Garden_DoorModel As Question
        Public QV6_Garden_DoorModelAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Example: if the window's Glass group contains Glass Type but lacks Exterior Panel Glass
        ''' Type, the first is taken locally and only the second is sought on the parent. If the
        ''' Glass group itself is missing, all three are sought on the parent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Me.Group1_Glass Is Nothing Then
                Me.Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Me.Q3_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                Me.Q4_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One throwaway Group local serves all three FindQuestion calls; nothing reads it
                ' afterward.
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_Glass_GlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", Group, Me.Q2_Glass_GlassType)
                End If
                If Me.Q3_Glass_ExteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", Group, Me.Q3_Glass_ExteriorPanelGlassType)
                End If
                If Me.Q4_Glass_InteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", Group, Me.Q4_Glass_InteriorPanelGlassType)
                End If
            End If

            ' Each answer is guarded on its own, so a question missing from both windows leaves
            ' only its own answer string Nothing while the others are still filled.
            If Not Me.Q2_Glass_GlassType Is Nothing Then
                Me.QV2_Glass_GlassTypeAnswer = Me.Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Not Me.Q3_Glass_ExteriorPanelGlassType Is Nothing Then
                Me.QV3_Glass_ExteriorPanelGlassTypeAnswer = Me.Q3_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Not Me.Q4_Glass_InteriorPanelGlassType Is Nothing Then
                Me.QV4_Glass_InteriorPanelGlassTypeAnswer = Me.Q4_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Repeats the lookup pattern for the Garden group and neither reads nor changes anything
        ''' InitQuestions1 sets.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Me.Group5_Garden = oWindow.QuestionGroups("Garden")
            If Not Me.Group5_Garden Is Nothing Then
                Me.Q6_Garden_DoorModel = Group5_Garden.Questions("Door Model")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q6_Garden_DoorModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", Group, Me.Q6_Garden_DoorModel)
                End If
            End If
            If Not Me.Q6_Garden_DoorModel Is Nothing Then
                Me.QV6_Garden_DoorModelAnswer = Me.Q6_Garden_DoorModel.CurrentAnswerBackendName
            End If


        End Sub
        ''' <summary>
        ''' Runs InitOtherFields and then both question initializers. All three are independent, so
        ''' a new question group can be added as another Init method called here.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            '>> Initialize all initialization methods here   
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPE362: series ID plus the Frame group's Complete Door
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNPE354
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer

        '>> Instance fields for setup questions
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CompleteDoor As Question
        Public QV2_Frame_CompleteDoorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Group, Me.Q2_Frame_CompleteDoor)
                End If
            End If
            If Not Me.Q2_Frame_CompleteDoor Is Nothing Then
                Me.QV2_Frame_CompleteDoorAnswer = Me.Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Builds the whole snapshot at once; later answer changes on the window need a new
        ''' instance to be seen.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            '>> Initialize all initialization methods here   
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Series-ID-only holder, identical in shape to WindowInfo_WNPE363.
    ''' </summary>
    Private Class WindowInfo_WNPE355
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Series-ID-only holder; a null window leaves iSeriesID at 0.
    ''' </summary>
    Private Class WindowInfo_WNPE360
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Series-ID-only holder, read once in the constructor.
    ''' </summary>
    Private Class WindowInfo_WNPE359
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Series-ID-only holder with the same InitOtherFields as its siblings.
    ''' </summary>
    Private Class WindowInfo_WNPE347
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()


        End Sub
    End Class
    ''' <summary>
    ''' Gathers four Frame answers: three as backend answer names and one, Custom Jamb Overall
    ''' Width, as a float, plus the series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE361
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer

        '>> Instance fields for setup questions
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_InteriorPVCJTrim34 As Question
        Public QV3_Frame_InteriorPVCJTrim34Answer As String
        Public Q4_Frame_OtherJambExtensionWidth As Question
        Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary>
        ''' The field name carries FreeNumeric, but the key used for both lookups is just Custom
        ''' Jamb Overall Width.
        ''' </summary>
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 and keeps that value when the question is found on neither window, so a
        ''' missing question reads as -1 rather than 0.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                ' The doubled quotes are VB escapes, so the key passed contains literal quote
                ' characters around J and after 3/4.
                Me.Q3_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
                Me.Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Me.Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing

                If Me.Q2_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Group, Me.Q2_Frame_JambWidth)
                End If
                If Me.Q3_Frame_InteriorPVCJTrim34 Is Nothing Then
                    ' Uses the identical escaped key, so the parent is searched under the same
                    ' name as the local group.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", Group, Me.Q3_Frame_InteriorPVCJTrim34)
                End If
                If Me.Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group, Me.Q4_Frame_OtherJambExtensionWidth)
                End If
                If Me.Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Group, Me.Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If
            End If
            If Not Me.Q2_Frame_JambWidth Is Nothing Then
                Me.QV2_Frame_JambWidthAnswer = Me.Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Me.Q3_Frame_InteriorPVCJTrim34 Is Nothing Then
                Me.QV3_Frame_InteriorPVCJTrim34Answer = Me.Q3_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            End If
            If Not Me.Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                Me.QV4_Frame_OtherJambExtensionWidthAnswer = Me.Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' This question alone is read through CurrentFloatValue instead of
            ' CurrentAnswerBackendName, and its result replaces the -1 default.
            If Not Me.Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                Me.QV5_Frame_CustomJambOverallWidthFloatValue = Me.Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If

        End Sub
        ''' <summary>
        ''' Runs InitOtherFields before InitQuestions1; neither depends on the other's fields.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            '>> Initialize all initialization methods here
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the Screen group's Screen Side and Screen Option answers along with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE344
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer

        '>> Instance fields for setup questions
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenSide As Question
        Public QV2_Screen_ScreenSideAnswer As String
        Public Q3_Screen_ScreenOption As Question
        Public QV3_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Each Screen question gets its own parent fallback, so one can come from the window and
        ''' the other from the parent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenSide = Group1_Screen.Questions("Screen Side")
                Me.Q3_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenSide Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", Group, Me.Q2_Screen_ScreenSide)
                End If
                If Me.Q3_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", Group, Me.Q3_Screen_ScreenOption)
                End If
            End If
            If Not Me.Q2_Screen_ScreenSide Is Nothing Then
                Me.QV2_Screen_ScreenSideAnswer = Me.Q2_Screen_ScreenSide.CurrentAnswerBackendName
            End If
            If Not Me.Q3_Screen_ScreenOption Is Nothing Then
                Me.QV3_Screen_ScreenOptionAnswer = Me.Q3_Screen_ScreenOption.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            '>> Initialize all initialization methods here
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Reads two plain window properties and no questions.
    ''' </summary>
    Private Class WindowInfo_WNPE345
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts at 0, and a null window leaves it there, since InitOtherFields returns before
        ''' assigning.
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
            ' BaseProductType is copied once at construction, so later changes on the window are
            ' not reflected here.
            Me.iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Series-ID-only holder, built the same way as WindowInfo_WNPE363.
    ''' </summary>
    Private Class WindowInfo_WNPE351
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Combines the series ID and base product type with the Frame group's Luma Frame Vintage
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNPE353
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts at 0 and is replaced by the window's BaseProductType only when a window is given.
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        '>> Instance fields for setup questions
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaFrameVintage As Question
        Public QV2_Frame_LumaFrameVintageAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
            Me.iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Single-question Frame lookup with the usual parent fallback. Its answer stays Nothing if
        ''' neither window has the question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_LumaFrameVintage = Group1_Frame.Questions("Luma Frame Vintage")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_Frame_LumaFrameVintage Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", Group, Me.Q2_Frame_LumaFrameVintage)
                End If
            End If
            If Not Me.Q2_Frame_LumaFrameVintage Is Nothing Then
                Me.QV2_Frame_LumaFrameVintageAnswer = Me.Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            '>> Initialize all initialization methods here   
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Series-ID-only holder, built the same way as its siblings.
    ''' </summary>
    Private Class WindowInfo_WNPE358
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iSeriesID As Integer


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Reads the Interior Frame Material answer and the Custom Interior Jamb Extension Width float
    ''' from the Frame group. It has no InitOtherFields, so it carries no series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE339
        Public oWindow As AWindow
        '>> Instance fields for setup questions
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        Public Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question
        ''' <summary>
        ''' Keeps -1 when the question is absent from both windows, mirroring the float field in
        ''' WindowInfo_WNPE361.
        ''' </summary>
        Public QV3_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group1_Frame.Questions("Custom Interior Jamb Extension Width")

            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", Group, Me.Q2_Frame_InteriorFrameMaterial)
                End If
                If Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", Group, Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                End If
            End If

            If Not Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then
                Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            ' Float read is guarded like the string answers; without a question object the -1
            ' default survives.
            If Not Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                Me.QV3_Frame_CustomInteriorJambExtensionWidthFloatValue = Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub
        ''' <summary>
        ''' Calls only InitQuestions1; a null window leaves both answers at their defaults of
        ''' Nothing and -1.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            '>> Initialize all initialization methods here
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures three answers from the Unit Type group: Operation / Venting, Unit Type and Slab
    ''' Material.
    ''' </summary>
    Private Class WindowInfo_WNPE341
        Public oWindow As AWindow
        '>> Instance fields for setup questions
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperationVenting As Question
        Public QV2_UnitType_OperationVentingAnswer As String
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        Public Q4_UnitType_SlabMaterial As Question
        Public QV4_UnitType_SlabMaterialAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The group and one of its questions share the name Unit Type; here the string selects
            ' the group, and in the next lines it selects the question within it.
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Me.Group1_UnitType Is Nothing Then
                Me.Q2_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                Me.Q3_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Me.Q4_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Group, Me.Q2_UnitType_OperationVenting)
                End If
                If Me.Q3_UnitType_UnitType Is Nothing Then
                    ' The first argument names the group and the second the question, matching the
                    ' local lookup above.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", Group, Me.Q3_UnitType_UnitType)
                End If
                If Me.Q4_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", Group, Me.Q4_UnitType_SlabMaterial)
                End If
            End If

            ' Each of the three answers is filled only if its own question was found locally or on
            ' the parent.
            If Not Me.Q2_UnitType_OperationVenting Is Nothing Then
                Me.QV2_UnitType_OperationVentingAnswer = Me.Q2_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
            If Not Me.Q3_UnitType_UnitType Is Nothing Then
                Me.QV3_UnitType_UnitTypeAnswer = Me.Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Me.Q4_UnitType_SlabMaterial Is Nothing Then
                Me.QV4_UnitType_SlabMaterialAnswer = Me.Q4_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            '>> Initialize all initialization methods here
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the base product type and a pair of flags; no questions are read.
    ''' </summary>
    Private Class WindowInfo_WNPE342
        Public oWindow As AWindow
        '>> Instance fields for other simultaneous initializers
        Public iBasePType As ProductTypes = 0
        ''' <summary>
        ''' Starts True while CF_ICAP579 starts False by default; nothing in this class changes
        ''' either.
        ''' </summary>
        Public CFNotSet_ICAP579 As Boolean = True
        Public CF_ICAP579 As Boolean
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            '>> Other simultaneous initializers      
            Me.iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' A null window leaves iBasePType at 0 and both flags at their starting values.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Captures Slab Material from the Unit Type group and Staining mode from the Color / Finish
    ''' group, each through its own Init method.
    ''' </summary>
    Private Class WindowInfo_WNPE343
        Public oWindow As AWindow
        '>> Instance fields for setup questions
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        Public QV2_UnitType_SlabMaterialAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Stainingmode As Question
        Public QV4_ColorFinish_StainingmodeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Me.Group1_UnitType Is Nothing Then
                Me.Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q2_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", Group, Me.Q2_UnitType_SlabMaterial)
                End If
            End If
            If Not Me.Q2_UnitType_SlabMaterial Is Nothing Then
                Me.QV2_UnitType_SlabMaterialAnswer = Me.Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' The same group string, with its spaces and slash, is reused as the group argument of
            ' the parent fallback below.
            Me.Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Not Me.Group3_ColorFinish Is Nothing Then
                Me.Q4_ColorFinish_Stainingmode = Group3_ColorFinish.Questions("Staining mode")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Me.Q4_ColorFinish_Stainingmode Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", Group, Me.Q4_ColorFinish_Stainingmode)
                End If
            End If
            If Not Me.Q4_ColorFinish_Stainingmode Is Nothing Then
                Me.QV4_ColorFinish_StainingmodeAnswer = Me.Q4_ColorFinish_Stainingmode.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Runs both question initializers; they touch separate fields, so either can be changed
        ''' without affecting the other.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            '>> Initialize all initialization methods here
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
End Class
