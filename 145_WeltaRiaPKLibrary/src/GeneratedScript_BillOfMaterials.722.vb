' Option Strict Off permits late binding and implicit narrowing in this file. The code builds
' small snapshot objects that each wrap one window or one grille application. A constructor stores
' the wrapped object, then calls InitOtherFields to copy plain values such as the grille pattern
' index, series ID, product type, GAI or glass list, then calls the InitQuestions methods in
' number order. Each InitQuestions method looks up configuration questions and copies each
' question's CurrentAnswerBackendName into a string field. Window questions come from the window's
' own named group, with the parent window searched for any question still Nothing; glass questions
' come from the first glass object; grille application questions come directly from the
' application.
Option Strict Off
Imports WeltaRia
Imports WeltaRia.DataInterface
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Class WindowInfo_WNAIV983 - Partial may not delete "

    Private Partial Class WindowInfo_WNAIV983

#Region " InitQuestions1 - Partial okay to edit "

        ''' <summary>
        ''' Fills the two Base Color question fields in two passes: first from the window's own
        ''' "Base Color" group, then, only when a parent window exists, by asking the parent for
        ''' whichever question is still Nothing. The answer strings are copied only after both
        ''' passes, so a question found on the parent is handled the same as a local one. With
        ''' oWindow Nothing, every field keeps its default.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The group is kept even if neither question is found in it. When a question comes
            ' from the parent instead, this field still holds the window's own group, which may be
            ' Nothing.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' Example: a window without a "Base Color" group, whose parent has one, leaves both
            ' questions Nothing here, so both are looked up through the parent. If the window's
            ' group has only the exterior question, only the interior one is requested from the
            ' parent.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Takes whatever group FindQuestion reports. The same local is shared by every
                ' call and is never read afterwards, so only the question argument affects this
                ' method.
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", _dummyGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q5_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", _dummyGroup, Q5_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' A question that is still Nothing leaves its answer field at Nothing rather than an
            ' empty string.
            If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Not Q5_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                QV5_BaseColor_InteriorAluminumBaseColorAnswer = Q5_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " InitQuestions2 - Partial okay to edit "

        ''' <summary>
        ''' Uses the same two-pass lookup as InitQuestions1, but for the single "Paint" question in
        ''' "Color / Finish". It writes no field that InitQuestions1 writes.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Not Group3_ColorFinish Is Nothing Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q4_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", _dummyGroup, Q4_ColorFinish_Paint)
                End If
            End If
            If Not Q4_ColorFinish_Paint Is Nothing Then
                QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        ''' <summary>
        ''' The window is stored first because every Init method exits early when oWindow is
        ''' Nothing. InitOtherFields runs before the question methods, which run in number order.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV983 - Partial may not delete

#Region " Class WindowInfo_WNAIV786 - Partial may not delete "

    ''' <summary>
    ''' Captures a window's grille pattern index and the "Vertical Bars" answer of the window's
    ''' first glass object.
    ''' </summary>
    Private Class WindowInfo_WNAIV786
        Public oWindow As AWindow
        Public iGPI As Integer
        ''' <summary>
        ''' The list is created with the object, so GetGlassObjects receives an existing list to
        ''' fill. Only Count and the first item are read later, so a window with several glass
        ''' objects contributes one.
        ''' </summary>
        Public oGlassList As New GlassList
        ''' <summary>
        ''' Holds the first glass in oGlassList, or Nothing when the list is empty.
        ''' </summary>
        Public GPQA As Glass
        Public Q1_GPQA_VerticalBars As Question
        Public QV1_GPQA_VerticalBarsAnswer As String

#Region " InitOtherFields - Partial okay to edit "

        ''' <summary>
        ''' Copies the grille pattern index and collects glass objects. When
        ''' GetGrillePatternFromThisOrParent gives Nothing, iGPI stays 0, which cannot be told apart
        ''' from a pattern whose GPI is 0.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Dim oGrillePattern As AGrillePattern
            oGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If Not oGrillePattern Is Nothing Then
                iGPI = oGrillePattern.GPI
            End If
            ' This must run before InitQuestions1, which takes its glass from this list. In the
            ' reverse order the list would still be empty and no question would be found.
            oWindow.GetGlassObjects(oGlassList, False, False)
        End Sub

#End Region

#Region " InitQuestions1 - Partial okay to edit "

        ''' <summary>
        ''' Reads "Vertical Bars" from the first glass only, with no parent-window fallback.
        ''' Example: a window with no glass gives Count 0, so GPQA, the question and the answer all
        ''' remain Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            If oGlassList.Count > 0 Then
                ' Index 0 is read only after the Count check, so an empty list never raises an
                ' index error here.
                GPQA = oGlassList(0)
            End If
            If Not GPQA Is Nothing Then
                Q1_GPQA_VerticalBars = GPQA.Questions("Vertical Bars")
            End If
            If Not Q1_GPQA_VerticalBars Is Nothing Then
                QV1_GPQA_VerticalBarsAnswer = Q1_GPQA_VerticalBars.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window, then runs InitOtherFields before InitQuestions1 so that the glass
            ' list is filled before it is read.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV786 - Partial may not delete

#Region " Class WindowInfo_WNAIV787 - Partial may not delete "

    ''' <summary>
    ''' Has the same shape as WindowInfo_WNAIV786, but reads "Horizontal Bars" from the first glass
    ''' object.
    ''' </summary>
    Private Class WindowInfo_WNAIV787
        Public oWindow As AWindow
        Public iGPI As Integer
        Public oGlassList As New GlassList
        Public GPQA As Glass
        Public Q1_GPQA_HorizontalBars As Question
        Public QV1_GPQA_HorizontalBarsAnswer As String

#Region " InitOtherFields - Partial okay to edit "

        ''' <summary>
        ''' Follows the same steps as WindowInfo_WNAIV786.InitOtherFields. iGPI stays 0 when neither
        ''' the window nor its parent gives a grille pattern.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Dim oGrillePattern As AGrillePattern
            oGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If Not oGrillePattern Is Nothing Then
                iGPI = oGrillePattern.GPI
            End If
            ' Fills the list that InitQuestions1 depends on; the constructor keeps this call ahead
            ' of the glass lookup.
            oWindow.GetGlassObjects(oGlassList, False, False)
        End Sub

#End Region

#Region " InitQuestions1 - Partial okay to edit "

        ''' <summary>
        ''' Takes the first glass's "Horizontal Bars" question. An empty glass list leaves GPQA, the
        ''' question and its answer at Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            If oGlassList.Count > 0 Then
                GPQA = oGlassList(0)
            End If
            If Not GPQA Is Nothing Then
                Q1_GPQA_HorizontalBars = GPQA.Questions("Horizontal Bars")
            End If
            If Not Q1_GPQA_HorizontalBars Is Nothing Then
                QV1_GPQA_HorizontalBarsAnswer = Q1_GPQA_HorizontalBars.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV787 - Partial may not delete

#Region " Class WindowInfo_WNAIV777 - Partial may not delete "

    ''' <summary>
    ''' Gathers, for one window, its series ID and grille pattern index, the first glass's "Grille
    ''' Division Type" answer, the "Garden" "Door Model" answer, and the "Glass Type" and "Glazing
    ''' Method" answers. Window-level questions fall back to the parent window; the glass question
    ''' does not.
    ''' </summary>
    Private Class WindowInfo_WNAIV777
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iGPI As Integer
        Public oGlassList As New GlassList
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public GPQA As Glass
        Public Q1_GPQA_GrilleDivisionType As Question
        Public QV1_GPQA_GrilleDivisionTypeAnswer As String
        Public Group2_Garden As QuestionGroup
        Public Q3_Garden_DoorModel As Question
        Public QV3_Garden_DoorModelAnswer As String
        Public Group4_Glass As QuestionGroup
        Public Q5_Glass_GlassType As Question
        Public QV5_Glass_GlassTypeAnswer As String
        Public Q6_Glass_GlazingMethod As Question
        Public QV6_Glass_GlazingMethodAnswer As String

#Region " InitOtherFields - Partial okay to edit "

        ''' <summary>
        ''' Reads SeriesID and the grille pattern before filling the glass list. With a Nothing
        ''' window, iSeriesID and iGPI stay 0 and the list stays empty.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            Dim oGrillePattern As AGrillePattern
            oGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If Not oGrillePattern Is Nothing Then
                iGPI = oGrillePattern.GPI
            End If
            oWindow.GetGlassObjects(oGlassList, False, False)
        End Sub

#End Region

#Region " InitQuestions1 - Partial okay to edit "

        ''' <summary>
        ''' Relies on oGlassList having been filled by InitOtherFields. Only index 0 is used, so the
        ''' answer comes from the first glass object returned.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            If oGlassList.Count > 0 Then
                GPQA = oGlassList(0)
            End If
            If Not GPQA Is Nothing Then
                Q1_GPQA_GrilleDivisionType = GPQA.Questions("Grille Division Type")
            End If
            If Not Q1_GPQA_GrilleDivisionType Is Nothing Then
                QV1_GPQA_GrilleDivisionTypeAnswer = Q1_GPQA_GrilleDivisionType.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " InitQuestions2 - Partial okay to edit "

        ''' <summary>
        ''' Looks in the local "Garden" group first, then uses the parent's FindQuestion only if
        ''' "Door Model" is still Nothing and a parent exists. A top-level window without that group
        ''' leaves the answer Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group2_Garden = oWindow.QuestionGroups("Garden")
            If Not Group2_Garden Is Nothing Then
                Q3_Garden_DoorModel = Group2_Garden.Questions("Door Model")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q3_Garden_DoorModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", _dummyGroup, Q3_Garden_DoorModel)
                End If
            End If
            If Not Q3_Garden_DoorModel Is Nothing Then
                QV3_Garden_DoorModelAnswer = Q3_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " InitQuestions3 - Partial okay to edit "

        ''' <summary>
        ''' Both "Glass" questions are tried locally first, then each missing one is requested from
        ''' the parent separately. As a result, "Glass Type" can come from the window while "Glazing
        ''' Method" comes from its parent.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            Group4_Glass = oWindow.QuestionGroups("Glass")
            If Not Group4_Glass Is Nothing Then
                Q5_Glass_GlassType = Group4_Glass.Questions("Glass Type")
                Q6_Glass_GlazingMethod = Group4_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q5_Glass_GlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", _dummyGroup, Q5_Glass_GlassType)
                End If
                If Q6_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", _dummyGroup, Q6_Glass_GlazingMethod)
                End If
            End If
            If Not Q5_Glass_GlassType Is Nothing Then
                QV5_Glass_GlassTypeAnswer = Q5_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Not Q6_Glass_GlazingMethod Is Nothing Then
                QV6_Glass_GlazingMethodAnswer = Q6_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        ''' <summary>
        ''' Call order matters only between InitOtherFields and InitQuestions1, because of the glass
        ''' list. InitQuestions2 and InitQuestions3 read the window directly.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV777 - Partial may not delete

#Region " Class GrilleAppInfo_WNAIV777 - Partial may not delete "

    ''' <summary>
    ''' Holds a grille application and its GAI; a Nothing ga leaves iGAI at 0.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV777
        Public ga As AGrilleApp
        Public iGAI As Integer

#Region " InitOtherFields - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub

#End Region

    End Class

#End Region ' Class GrilleAppInfo_WNAIV777 - Partial may not delete

#Region " Class WindowInfo_WNAIV785 - Partial may not delete "

    ''' <summary>
    ''' Holds only the grille pattern index found on the window or its parent, or 0 when neither has
    ''' one.
    ''' </summary>
    Private Class WindowInfo_WNAIV785
        Public oWindow As AWindow
        Public iGPI As Integer

#Region " InitOtherFields - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Dim oGrillePattern As AGrillePattern
            oGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If Not oGrillePattern Is Nothing Then
                iGPI = oGrillePattern.GPI
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV785 - Partial may not delete

#Region " Class GrilleAppInfo_WNAIV782 - Partial may not delete "

    ''' <summary>
    ''' Captures four answers read directly from a grille application's own questions, with no group
    ''' level and no parent fallback.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV782
        Public ga As AGrilleApp
        Public iGAI As Integer
        Public Q1_ga_PaintGrilles As Question
        Public QV1_ga_PaintGrillesAnswer As String
        Public Q2_ga_Paintedgrillconfiguration As Question
        Public QV2_ga_PaintedgrillconfigurationAnswer As String
        Public Q3_ga_PaintedColor As Question
        Public QV3_ga_PaintedColorAnswer As String
        Public Q4_ga_GrilleColor As Question
        Public QV4_ga_GrilleColorAnswer As String

#Region " InitOtherFields - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

#End Region

#Region " InitQuestions1 - Partial okay to edit "

        ''' <summary>
        ''' All four questions are looked up first, and each answer is copied only if its question
        ''' exists, so one missing question does not block the others. Example: if ga has only
        ''' "Paint Grilles" and "Grille Color", QV1 and QV4 receive backend names while QV2 and QV3
        ''' stay Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub
            Q1_ga_PaintGrilles = ga.Questions("Paint Grilles")
            Q2_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q3_ga_PaintedColor = ga.Questions("Painted Color")
            Q4_ga_GrilleColor = ga.Questions("Grille Color")
            If Not Q1_ga_PaintGrilles Is Nothing Then
                QV1_ga_PaintGrillesAnswer = Q1_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Not Q2_ga_Paintedgrillconfiguration Is Nothing Then
                QV2_ga_PaintedgrillconfigurationAnswer = Q2_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            End If
            If Not Q3_ga_PaintedColor Is Nothing Then
                QV3_ga_PaintedColorAnswer = Q3_ga_PaintedColor.CurrentAnswerBackendName
            End If
            If Not Q4_ga_GrilleColor Is Nothing Then
                QV4_ga_GrilleColorAnswer = Q4_ga_GrilleColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region

    End Class

#End Region ' Class GrilleAppInfo_WNAIV782 - Partial may not delete

#Region " Class WindowInfo_WNAIV776 - Partial may not delete "

    ''' <summary>
    ''' Collects four "Glass" group answers for a window. Without an InitOtherFields step, the
    ''' constructor goes straight to the question lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIV776
        Public oWindow As AWindow
        Public CFNotSet_IsPartInTrackPoint777 As Boolean = True
        Public CF_IsPartInTrackPoint777 As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_GlazingMethod As Question
        Public QV3_Glass_GlazingMethodAnswer As String
        Public Q4_Glass_ExteriorPanelGlassType As Question
        Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q5_Glass_InteriorPanelGlassType As Question
        Public QV5_Glass_InteriorPanelGlassTypeAnswer As String

#Region " InitQuestions1 - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q3_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                Q4_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                Q5_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If
            ' Each of the four questions is requested from the parent on its own. A window whose
            ' "Glass" group holds only "Glass Type" still sends the other three lookups to the
            ' parent.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q2_Glass_GlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", _dummyGroup, Q2_Glass_GlassType)
                End If
                If Q3_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", _dummyGroup, Q3_Glass_GlazingMethod)
                End If
                If Q4_Glass_ExteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", _dummyGroup, Q4_Glass_ExteriorPanelGlassType)
                End If
                If Q5_Glass_InteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", _dummyGroup, Q5_Glass_InteriorPanelGlassType)
                End If
            End If
            If Not Q2_Glass_GlassType Is Nothing Then
                QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Not Q3_Glass_GlazingMethod Is Nothing Then
                QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            If Not Q4_Glass_ExteriorPanelGlassType Is Nothing Then
                QV4_Glass_ExteriorPanelGlassTypeAnswer = Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Not Q5_Glass_InteriorPanelGlassType Is Nothing Then
                QV5_Glass_InteriorPanelGlassTypeAnswer = Q5_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        ''' <summary>
        ''' There is a single Init step, so nothing here depends on call order.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV776 - Partial may not delete

#Region " Class GrilleAppInfo_WNAIV776 - Partial may not delete "

    ''' <summary>
    ''' Like GrilleAppInfo_WNAIV777, this keeps only the GAI of the wrapped application.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV776
        Public ga As AGrilleApp
        Public iGAI As Integer

#Region " InitOtherFields - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub

#End Region

    End Class

#End Region ' Class GrilleAppInfo_WNAIV776 - Partial may not delete

#Region " Class WindowInfo_WNAIV778 - Partial may not delete "

    ''' <summary>
    ''' Pairs the grille pattern index with the "Garden" "Door Model" answer. Unlike
    ''' WindowInfo_WNAIV777, it collects no glass objects.
    ''' </summary>
    Private Class WindowInfo_WNAIV778
        Public oWindow As AWindow
        Public iGPI As Integer
        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String

#Region " InitOtherFields - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Dim oGrillePattern As AGrillePattern
            oGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If Not oGrillePattern Is Nothing Then
                iGPI = oGrillePattern.GPI
            End If
        End Sub

#End Region

#Region " InitQuestions1 - Partial okay to edit "

        ''' <summary>
        ''' The door model comes from the window's "Garden" group, or failing that from the parent.
        ''' The answer stays Nothing when neither supplies the question.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Not Group1_Garden Is Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", _dummyGroup, Q2_Garden_DoorModel)
                End If
            End If
            If Not Q2_Garden_DoorModel Is Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV778 - Partial may not delete

#Region " Class WindowInfo_WNAIV816 - Partial may not delete "

    ''' <summary>
    ''' Holds only the window's base product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV816
        Public oWindow As AWindow
        ''' <summary>
        ''' Assigning Nothing to an enum field gives its zero value, and that value remains when
        ''' oWindow is Nothing.
        ''' </summary>
        Public iBasePType As ProductTypes = Nothing

#Region " InitOtherFields - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iBasePType = oWindow.BaseProductType
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV816 - Partial may not delete

#Region " Class WindowInfo_WNAIV853 - Partial may not delete "

    ''' <summary>
    ''' Reads "Lock Type" and "Keyed Option" from the window's "Hardware" group, falling back to the
    ''' parent for whichever one is missing.
    ''' </summary>
    Private Class WindowInfo_WNAIV853
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Q3_Hardware_KeyedOption As Question
        Public QV3_Hardware_KeyedOptionAnswer As String

#Region " InitQuestions1 - Partial okay to edit "

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
                Q3_Hardware_KeyedOption = Group1_Hardware.Questions("Keyed Option")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q2_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", _dummyGroup, Q2_Hardware_LockType)
                End If
                If Q3_Hardware_KeyedOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", _dummyGroup, Q3_Hardware_KeyedOption)
                End If
            End If
            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Not Q3_Hardware_KeyedOption Is Nothing Then
                QV3_Hardware_KeyedOptionAnswer = Q3_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " Constructor - Partial okay to eidt "

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV853 - Partial may not delete

#Region " Class WindowInfo_WNAIV847 - Partial may not delete "

    Private Partial Class WindowInfo_WNAIV847
        ''' <summary>
        ''' Each Question field is paired with a QV string that receives the question's backend
        ''' answer name, or stays Nothing when the question is not found locally or on the parent.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Q10_Hardware_KeyedOption As Question
        Public QV10_Hardware_KeyedOptionAnswer As String
        Public Q13_Hardware_LockColor As Question
        Public QV13_Hardware_LockColorAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_BaseColor As Question
        Public QV4_BaseColor_BaseColorAnswer As String
        Public Q11_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV11_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q12_BaseColor_InteriorAluminumBaseColor As Question
        Public QV12_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group5_ColorFinish As QuestionGroup
        Public Q6_ColorFinish_PaintMortiseHandle As Question
        Public QV6_ColorFinish_PaintMortiseHandleAnswer As String
        Public Q7_ColorFinish_Paint As Question
        Public QV7_ColorFinish_PaintAnswer As String
        Public Q8_ColorFinish_ExteriorColor As Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q9_ColorFinish_PaintColor As Question
        Public QV9_ColorFinish_PaintColorAnswer As String

#Region " InitOtherFields - Partial okay to edit "

        ''' <summary>
        ''' Copies only the series ID, which stays 0 when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

#End Region

#Region " InitQuestions1 - Partial okay to edit "

        ''' <summary>
        ''' Looks up three "Hardware" questions locally, then asks the parent only for those still
        ''' Nothing. All three answers are copied after both passes.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
                Q10_Hardware_KeyedOption = Group1_Hardware.Questions("Keyed Option")
                Q13_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q2_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", _dummyGroup, Q2_Hardware_LockType)
                End If
                If Q10_Hardware_KeyedOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", _dummyGroup, Q10_Hardware_KeyedOption)
                End If
                If Q13_Hardware_LockColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", _dummyGroup, Q13_Hardware_LockColor)
                End If
            End If
            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Not Q10_Hardware_KeyedOption Is Nothing Then
                QV10_Hardware_KeyedOptionAnswer = Q10_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
            If Not Q13_Hardware_LockColor Is Nothing Then
                QV13_Hardware_LockColorAnswer = Q13_Hardware_LockColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

#Region " InitQuestions2 - Partial okay to edit "

        ''' <summary>
        ''' The group and one of its questions are both named "Base Color", so the fallback call
        ''' passes that name twice: once as the group name and once as the question name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group3_BaseColor Is Nothing Then
                Q4_BaseColor_BaseColor = Group3_BaseColor.Questions("Base Color")
                Q11_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
                Q12_BaseColor_InteriorAluminumBaseColor = Group3_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim _dummyGroup As QuestionGroup = Nothing
                If Q4_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", _dummyGroup, Q4_BaseColor_BaseColor)
                End If
                If Q11_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", _dummyGroup, Q11_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q12_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", _dummyGroup, Q12_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' Each answer is copied independently, so a found "Base Color" question still gets its
            ' answer even if both aluminum color questions are absent.
            If Not Q4_BaseColor_BaseColor Is Nothing Then
                QV4_BaseColor_BaseColorAnswer = Q4_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Not Q11_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV11_BaseColor_ExteriorAluminumBaseColorAnswer = Q11_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Not Q12_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                QV12_BaseColor_InteriorAluminumBaseColorAnswer = Q12_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

#End Region

    End Class

#End Region ' Class WindowInfo_WNAIV847 - Partial may not delete

End Class
