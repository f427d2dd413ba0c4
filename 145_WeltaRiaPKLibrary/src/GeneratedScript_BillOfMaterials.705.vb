Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "ROMN"

    ''' <summary>
    ''' Cached Information for a grilleApp
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1021
    ''' </remarks>
    Private Class GrilleAppInfo_WNAIV1021

        ''' <summary>
        ''' The grille group for this info.
        ''' </summary>
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the grille app is Nothing, because the constructor then leaves it unset.
        ''' </summary>
        Public iGAI As Integer

        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q5_ga_SpacerBarIncluded As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV5_ga_SpacerBarIncludedAnswer As String

        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no grille app, iGAI keeps its default of 0, so the cache still builds without
            ' an exception.
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub

#Region " QV Initialization "

        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then Return

            ' If the grille app has no "Spacer Bar Included" question, the answer stays Nothing.
            ' Unlike the window classes, a grille app has no parent fallback.
            Q5_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            If Q5_ga_SpacerBarIncluded IsNot Nothing Then
                ' The backend name is copied once here as a string, so a later change to the
                ' answer is not seen through this field. Read Q5_ga_SpacerBarIncluded for the live
                ' value.
                QV5_ga_SpacerBarIncludedAnswer = Q5_ga_SpacerBarIncluded.CurrentAnswerBackendName
            End If

        End Sub
#End Region

        ''' <summary>
        ''' Save off the GrilleApp to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="ga">The Grille App that owns this grilleinfo</param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' This must be assigned before the Init calls. Each of them reads ga and returns early
            ' when it is Nothing.
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a Window 
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1021
    ''' </remarks>
    Private Class WindowInfo_WNAIV1021

        ''' <summary> Windowinfo for lookups </summary>
        Public oWindow As AWindow

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Initialize local  variables to avoid lookups in PKs 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no window, iSeriesID and iGPI both stay 0.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            ' The grille pattern may come from this window or its parent. iGPI stays 0 when
            ' neither has one.
            Dim oGP As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            If oGP IsNot Nothing Then
                iGPI = oGP.GPI
            End If

        End Sub

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iGPI As Integer

        ''' <summary>
        ''' Each CF_ value defaults to False. Its paired CFNotSet_ flag starts True, and that flag
        ''' is the only thing telling a result that has not been stored apart from a stored False.
        ''' </summary>
        Public CFNotSet_AcI755Cpto As Boolean = True
        Public CF_AcI755Cpto As Boolean
        Public CFNotSet_A135I755Cmts As Boolean = True
        Public CF_A135I755Cmts As Boolean
        Public CFNotSet_A176I755Cmts As Boolean = True
        Public CF_A176I755Cmts As Boolean
        Public CFNotSet_A179I755Cmts As Boolean = True
        Public CF_A179I755Cmts As Boolean
        Public CFNotSet_A180I755Cmts As Boolean = True
        Public CF_A180I755Cmts As Boolean
        Public CFNotSet_A181I755Cmts As Boolean = True
        Public CF_A181I755Cmts As Boolean
        Public CFNotSet_A182I755Cmts As Boolean = True
        Public CF_A182I755Cmts As Boolean
        Public CFNotSet_A133I755Cmts As Boolean = True
        Public CF_A133I755Cmts As Boolean
        Public CFNotSet_A134I755Cmts As Boolean = True
        Public CF_A134I755Cmts As Boolean
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Group1_Garden As QuestionGroup
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q2_Garden_DoorModel As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV2_Garden_DoorModelAnswer As String

        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Group3_Glass As QuestionGroup
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Q4_Glass_GlazingMethod As Question
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public QV4_Glass_GlazingMethodAnswer As String


        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' The lookup runs in two stages. The window's own group is tried first. The parent is
            ' asked only for a question that is still Nothing afterwards.
            If oWindow Is Nothing Then Return

            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            ' A window with no parent gets no fallback, so an unanswered question leaves its
            ' Answer field Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This is a scratch ByRef target for FindQuestion, and its value is thrown away.
                ' Group1_Garden therefore describes only this window's own group, and it can be
                ' Nothing even when the question was found on the parent.
                Dim Group As QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", Group, Q2_Garden_DoorModel)
            End If
            ' This reads whichever question was found, own or parent. The cached answer does not
            ' record which one supplied it.
            If Q2_Garden_DoorModel IsNot Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub
#Region " QV Initialization 2 "
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            ' The lookup order is the same as in InitQuestions1. The own "Glass" group is searched
            ' first, then the parent only if "Glazing Method" is still missing.
            If oWindow Is Nothing Then Return

            Group3_Glass = oWindow.QuestionGroups("Glass")
            If Group3_Glass IsNot Nothing Then
                Q4_Glass_GlazingMethod = Group3_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q4_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Group, Q4_Glass_GlazingMethod)
            End If
            If Q4_Glass_GlazingMethod IsNot Nothing Then
                QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName
            End If

        End Sub
#End Region

        ''' <summary>
        ''' Save off the Window to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="oWindow">The window to cache </param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' This must be assigned first. InitOtherFields and every InitQuestions routine read
            ' oWindow and return early when it is Nothing. In that case every field keeps its
            ' declared default.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a Window
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1005
    ''' </remarks>
    Private Class WindowInfo_WNAIV1005
        ''' <summary> Windowinfo for lookups </summary>
        Public oWindow As AWindow

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iSeriesID As Integer

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iBasePType As ProductTypes = Nothing ' Enum so define as nothing.
        ''' <summary>
        ''' Initialize local  variables to avoid lookups in PKs 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no window, iSeriesID stays 0 and iBasePType stays at the enum's zero value.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            ' The "= Nothing" on the declaration gives the enum its zero value. It is not a null,
            ' because an enum is a value type.
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Each CF_ value defaults to False. Its paired CFNotSet_ flag starts True, and that flag
        ''' is the only thing telling a result that has not been stored apart from a stored False.
        ''' </summary>
        Public CFNotSet_isCallFrameWidth4 As Boolean = True
        Public CF_isCallFrameWidth4 As Boolean
        Public CFNotSet_isCallFrameWidth5 As Boolean = True
        Public CF_isCallFrameWidth5 As Boolean
        Public CFNotSet_isCallFrameWidth6 As Boolean = True
        Public CF_isCallFrameWidth6 As Boolean
        Public CFNotSet_isCallFrameWidth7 As Boolean = True
        Public CF_isCallFrameWidth7 As Boolean
        Public CFNotSet_isCallFrameWidth8 As Boolean = True
        Public CF_isCallFrameWidth8 As Boolean
        Public CFNotSet_isCallFrameWidth9 As Boolean = True
        Public CF_isCallFrameWidth9 As Boolean
        Public CFNotSet_isCallFrameWidth10 As Boolean = True
        Public CF_isCallFrameWidth10 As Boolean
        Public CFNotSet_isCallFrameWidth12 As Boolean = True
        Public CF_isCallFrameWidth12 As Boolean
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Group1_Frame As QuestionGroup
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q2_Frame_JambWidth As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV2_Frame_JambWidthAnswer As String
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q3_Frame_OtherJambExtensionWidth As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q5_Frame_InteriorJambExtensionApplicationMethod As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV5_Frame_InteriorJambExtensionApplicationMethodAnswer As String

        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Group6_Hardware As QuestionGroup
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Q7_Hardware_Footlock As Question
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public QV7_Hardware_FootlockAnswer As String

        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Group8_UnitType As QuestionGroup
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Q9_UnitType_OperatingPanelExteriorView As Question
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public QV9_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' A missing "Frame" group sends all four questions to the parent. A group that lacks
            ' only some of them sends just those. Each question is resolved on its own, so one
            ' window can mix its own answers with its parent's.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                Q5_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' The same scratch Group is reused across the four FindQuestion calls, and its
                ' value is never read. Group1_Frame is not updated from the parent.
                Dim Group As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Group, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group, Q3_Frame_OtherJambExtensionWidth)
                ' This is the numeric question. It is cached as a float below, not as a backend
                ' name.
                If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Group, Q4_Frame_CustomJambOverallWidthFreeNumeric)
                If Q5_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", Group, Q5_Frame_InteriorJambExtensionApplicationMethod)
            End If
            If Q2_Frame_JambWidth IsNot Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' QV4 keeps its declared -1 when "Custom Jamb Overall Width" is found on neither this
            ' window nor its parent. So -1 means "no question", and a found question overwrites it
            ' with its current float value.
            If Q4_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Q5_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
                QV5_Frame_InteriorJambExtensionApplicationMethodAnswer = Q5_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
        End Sub
#Region " QV Initialization 2"
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' The fallback rule is the same as for the frame questions. The parent is consulted
            ' for "Footlock" only when this window's own "Hardware" group does not supply it.
            Group6_Hardware = oWindow.QuestionGroups("Hardware")
            If Group6_Hardware IsNot Nothing Then
                Q7_Hardware_Footlock = Group6_Hardware.Questions("Footlock")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q7_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Group, Q7_Hardware_Footlock)
            End If
            If Q7_Hardware_Footlock IsNot Nothing Then
                QV7_Hardware_FootlockAnswer = Q7_Hardware_Footlock.CurrentAnswerBackendName
            End If
        End Sub
#End Region
#Region " QV Initialization 3"
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            ' The lookup text must match the question name exactly as written, including the
            ' parentheses.
            Group8_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group8_UnitType IsNot Nothing Then
                Q9_UnitType_OperatingPanelExteriorView = Group8_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q9_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Group, Q9_UnitType_OperatingPanelExteriorView)
            End If
            If Q9_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV9_UnitType_OperatingPanelExteriorViewAnswer = Q9_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub
#End Region

        ''' <summary>
        ''' Save off the Window to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="oWindow">The window to cache </param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow must be set before these calls. The Init routines run in a fixed order, but
            ' each one only fills its own fields, so their order does not change the results.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a grilleApp
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1028
    ''' </remarks>
    Private Class GrilleAppInfo_WNAIV1028

        ''' <summary>
        ''' The grille group for this info.
        ''' </summary>
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the grille app is Nothing.
        ''' </summary>
        Public iGAI As Integer

        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub

#Region " QV Initialization "

#End Region

        ''' <summary>
        ''' Save off the GrilleApp to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="ga">The Grille App that owns this grilleinfo</param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' This must be assigned before InitOtherFields, which returns early when ga is
            ' Nothing. No questions are cached for this grille app.
            Me.ga = ga
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a Window 
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1028
    ''' </remarks>
    Private Class WindowInfo_WNAIV1028

        ''' <summary> Windowinfo for lookups </summary>
        Public oWindow As AWindow

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Initialize local  variables to avoid lookups in PKs 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no window, iSeriesID stays 0. Only the series ID is cached for this class, and
            ' no questions are.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID

        End Sub

#Region " QV Initialization "
#End Region

        ''' <summary>
        ''' Save off the Window to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="oWindow">The window to cache </param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' This must be assigned before InitOtherFields, which returns early when oWindow is
            ' Nothing.
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a grilleApp
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1029
    ''' </remarks>
    Private Class GrilleAppInfo_WNAIV1029

        ''' <summary>
        ''' The grille group for this info.
        ''' </summary>
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the grille app is Nothing.
        ''' </summary>
        Public iGAI As Integer

        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub

#Region " QV Initialization "

#End Region

        ''' <summary>
        ''' Save off the GrilleApp to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="ga">The Grille App that owns this grilleinfo</param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' This must be assigned before InitOtherFields, which returns early when ga is
            ' Nothing.
            Me.ga = ga
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a Window 
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1029
    ''' </remarks>
    Partial Private Class WindowInfo_WNAIV1029


        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' With no window, the group, the question and the answer all stay Nothing.
            If oWindow Is Nothing Then Return

            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            ' The parent is searched for "Door Model" only when the window's own "Garden" group is
            ' missing or does not contain it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", Group, Q2_Garden_DoorModel)
            End If
            If Q2_Garden_DoorModel IsNot Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub

#Region " QV Initialization "
#End Region

        ''' <summary>
        ''' Save off the Window to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="oWindow">The window to cache </param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' This must be assigned before the Init calls, because each one returns early when
            ' oWindow is Nothing.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a Window 
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV215
    ''' </remarks>
    Private Class WindowInfo_WNAIV215

        ''' <summary> Windowinfo for lookups </summary>
        Public oWindow As AWindow

        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Group1_Hardware As QuestionGroup
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q2_Hardware_BoreRequirements As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV2_Hardware_BoreRequirementsAnswer As String


        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' With no window, the group, the question and the answer all stay Nothing.
            If oWindow Is Nothing Then Return

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_BoreRequirements = Group1_Hardware.Questions("Bore Requirements")
            End If
            ' The parent is searched for "Bore Requirements" only when the window's own "Hardware"
            ' group does not supply it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q2_Hardware_BoreRequirements Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", Group, Q2_Hardware_BoreRequirements)
            End If
            If Q2_Hardware_BoreRequirements IsNot Nothing Then
                QV2_Hardware_BoreRequirementsAnswer = Q2_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If
        End Sub

#Region " QV Initialization "
#End Region

        ''' <summary>
        ''' Save off the Window to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="oWindow">The window to cache </param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' This must be assigned before InitQuestions1, which returns early when oWindow is
            ' Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a Window
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1024
    ''' </remarks>
    Private Class WindowInfo_WNAIV1024

#Region "class-scope declarations"
        ''' <summary> Windowinfo for lookups </summary>
        Public oWindow As AWindow

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iSeriesID As Integer

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iBasePType As ProductTypes = Nothing ' Enum so define as nothing.
        ''' <summary>
        ''' Initialize local  variables to avoid lookups in PKs 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no window, iSeriesID stays 0 and iBasePType stays at the enum's zero value.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Each CF_ value defaults to False. Its paired CFNotSet_ flag starts True, and that flag
        ''' is the only thing telling a result that has not been stored apart from a stored False.
        ''' </summary>
        Public CFNotSet_isCallFrameWidth4 As Boolean = True
        Public CF_isCallFrameWidth4 As Boolean
        Public CFNotSet_isCallFrameWidth5 As Boolean = True
        Public CF_isCallFrameWidth5 As Boolean
        Public CFNotSet_isCallFrameWidth6 As Boolean = True
        Public CF_isCallFrameWidth6 As Boolean
        Public CFNotSet_isCallFrameWidth7 As Boolean = True
        Public CF_isCallFrameWidth7 As Boolean
        Public CFNotSet_isCallFrameWidth8 As Boolean = True
        Public CF_isCallFrameWidth8 As Boolean
        Public CFNotSet_isCallFrameWidth9 As Boolean = True
        Public CF_isCallFrameWidth9 As Boolean
        Public CFNotSet_isCallFrameWidth10 As Boolean = True
        Public CF_isCallFrameWidth10 As Boolean
        Public CFNotSet_isCallFrameWidth12 As Boolean = True
        Public CF_isCallFrameWidth12 As Boolean
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Group1_Frame As QuestionGroup
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q2_Frame_JambWidth As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV2_Frame_JambWidthAnswer As String
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q3_Frame_OtherJambExtensionWidth As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q5_Frame_InteriorJambExtensionApplicationMethod As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV5_Frame_InteriorJambExtensionApplicationMethodAnswer As String
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Group6_Hardware As QuestionGroup
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Q7_Hardware_Footlock As Question
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public QV7_Hardware_FootlockAnswer As String
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Group8_UnitType As QuestionGroup
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Q9_UnitType_OperatingPanelExteriorView As Question
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public QV9_UnitType_OperatingPanelExteriorViewAnswer As String

#End Region 'class-scope declarations

#Region " QV Initialization "
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' A missing "Frame" group sends all four questions to the parent. Otherwise only the
            ' questions the group lacks are looked up there.
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                Q5_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                ' The scratch Group is reused across these calls, and its value is never read.
                ' Group1_Frame describes only this window's own group.
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Group, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Group, Q3_Frame_OtherJambExtensionWidth)
                If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Group, Q4_Frame_CustomJambOverallWidthFreeNumeric)
                If Q5_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", Group, Q5_Frame_InteriorJambExtensionApplicationMethod)
            End If
            If Q2_Frame_JambWidth IsNot Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' QV4 keeps its declared -1 when "Custom Jamb Overall Width" is found on neither this
            ' window nor its parent. A found question overwrites it with its current float value.
            If Q4_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Q5_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
                QV5_Frame_InteriorJambExtensionApplicationMethodAnswer = Q5_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group6_Hardware = oWindow.QuestionGroups("Hardware")
            If Group6_Hardware IsNot Nothing Then
                Q7_Hardware_Footlock = Group6_Hardware.Questions("Footlock")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q7_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Group, Q7_Hardware_Footlock)
            End If
            If Q7_Hardware_Footlock IsNot Nothing Then
                QV7_Hardware_FootlockAnswer = Q7_Hardware_Footlock.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            Group8_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group8_UnitType IsNot Nothing Then
                Q9_UnitType_OperatingPanelExteriorView = Group8_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q9_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Group, Q9_UnitType_OperatingPanelExteriorView)
            End If
            If Q9_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV9_UnitType_OperatingPanelExteriorViewAnswer = Q9_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub
#End Region

        ''' <summary>
        ''' Save off the Window to retrieve fields and question values by pre-caching them
        ''' </summary>
        ''' <param name="oWindow">The window to cache </param>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow must be set before these calls, because each Init routine returns early when
            ' it is Nothing. The answers are copied once here, so they reflect the configuration
            ' at construction time.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub

    End Class

    ''' <summary>
    ''' Cached Information for a Window
    ''' </summary>
    ''' <remarks>This class was generated
    ''' From Script: BOMs.WNAIV1085
    ''' </remarks>
    Partial Private Class WindowInfo_WNAIV1085

#Region "class-scope declarations"
        ''' <summary> Windowinfo for lookups </summary>
        Public oWindow As AWindow

        ''' <summary> Set in InitOtherFields() JitInPKCachingAttribute </summary>
        Public iBasePType As ProductTypes

        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Group1_Frame As QuestionGroup
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public Q2_Frame_CompleteDoor As Question
        ''' <summary> Set in InitQuestions1() JitInPKCachingAttribute </summary>
        Public QV2_Frame_CompleteDoorAnswer As String
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Group3_UnitType As QuestionGroup
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public Q4_UnitType_ShowAdditionalOptionsInternalOnly As Question
        ''' <summary> Set in InitQuestions2() JitInPKCachingAttribute </summary>
        Public QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Group5_Screen As QuestionGroup
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Q6_Screen_ScreenSide As Question
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public QV6_Screen_ScreenSideAnswer As String
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Q7_Screen_LumaPanelSetup As Question
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public QV7_Screen_LumaPanelSetupAnswer As String
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public Q8_Screen_LumaScreenConfiguration As Question
        ''' <summary> Set in InitQuestions3() JitInPKCachingAttribute </summary>
        Public QV8_Screen_LumaScreenConfigurationAnswer As String
#End Region 'class-scope declarations

        ''' <summary>
        ''' Initialize local  variables to avoid lookups in PKs 
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no window, iBasePType keeps the enum's zero value, because this declaration has
            ' no initializer.
            If oWindow Is Nothing Then Return

            iBasePType = oWindow.BaseProductType
        End Sub

#Region " QV Initialization "
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' The parent is consulted for "Complete Door" only when the window's own "Frame" group
            ' does not supply it.
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q2_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Group, Q2_Frame_CompleteDoor)
            End If
            If Q2_Frame_CompleteDoor IsNot Nothing Then
                QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If

        End Sub
#End Region
#Region " QV Initialization 2 "
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' The question name passed below contains a doubled space. Lookups use the text
            ' exactly as written.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_ShowAdditionalOptionsInternalOnly = Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q4_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", Group, Q4_UnitType_ShowAdditionalOptionsInternalOnly)
            End If
            If Q4_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
                QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q4_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If

        End Sub
#End Region
#Region " QV Initialization 3 "
        ''' <summary>
        ''' Initialize local question variables to avoid lookups
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            ' The three screen questions are resolved independently. Any of them missing from this
            ' window's "Screen" group is looked up on the parent one by one.
            Group5_Screen = oWindow.QuestionGroups("Screen")
            If Group5_Screen IsNot Nothing Then
                Q6_Screen_ScreenSide = Group5_Screen.Questions("Screen Side")
                Q7_Screen_LumaPanelSetup = Group5_Screen.Questions("Luma Panel Setup")
                Q8_Screen_LumaScreenConfiguration = Group5_Screen.Questions("Luma Screen Configuration")
            End If
            ' With no parent, a screen question absent from this window leaves its Answer field
            ' Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group As QuestionGroup = Nothing
                If Q6_Screen_ScreenSide Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", Group, Q6_Screen_ScreenSide)
                If Q7_Screen_LumaPanelSetup Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", Group, Q7_Screen_LumaPanelSetup)
                If Q8_Screen_LumaScreenConfiguration Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", Group, Q8_Screen_LumaScreenConfiguration)
            End If
            If Q6_Screen_ScreenSide IsNot Nothing Then
                QV6_Screen_ScreenSideAnswer = Q6_Screen_ScreenSide.CurrentAnswerBackendName
            End If
            If Q7_Screen_LumaPanelSetup IsNot Nothing Then
                QV7_Screen_LumaPanelSetupAnswer = Q7_Screen_LumaPanelSetup.CurrentAnswerBackendName
            End If
            If Q8_Screen_LumaScreenConfiguration IsNot Nothing Then
                QV8_Screen_LumaScreenConfigurationAnswer = Q8_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
            End If
        End Sub
#End Region

    End Class

#End Region

End Class
