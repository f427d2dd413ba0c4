' Nested helper classes that each take a snapshot of one window, or one grille app, for a
' bill-of-materials script: the constructor stores the AWindow or AGrilleApp and then copies
' selected values out of it. Question-reading classes first look up a question group by name on
' the window and fetch named questions from it. Any question still missing is looked up through
' the parent window's FindQuestion, and each question found has its CurrentAnswerBackendName (or
' CurrentFloatValue) copied into a QV field. Other classes copy window or grille-app properties
' such as SeriesID, ProductType, BaseProductType or GAI in an InitOtherFields step. These copies
' are taken once, during construction, and nothing here refreshes them; the CFNotSet_/CF_ Boolean
' pairs start as True/False and the constructors leave them that way.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
#Region " WNPE128 Window Script "

    Private Partial Class WindowInfo_WNPE128
        ''' <summary>
        ''' Starts at the ProductTypes zero value; neither InitQuestions1 nor the constructor below
        ''' assigns it.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0

        ''' <summary>
        ''' Two-stage lookup for the exterior and transom frame material questions. Worked case: if
        ''' the window's Frame group holds "Exterior Frame Material" but not "Transom Frame
        ''' Material", only the transom question goes to the parent's FindQuestion. Only the answers
        ''' actually found get copied.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            ' With no window, every group, question and answer field keeps its default Nothing,
            ' and the parent fallback is never tried.
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' The group lookup result is tested for Nothing; when the window has no Frame group,
            ' both direct question lookups are skipped and the questions depend only on the parent
            ' fallback.
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            ' The fallback runs only when a parent exists, so a top-level window that lacks a
            ' question leaves that question field Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch group shared by both FindQuestion calls; nothing reads it afterwards, so
                ' Group1_Frame keeps whatever the window itself returned, even when a question
                ' came from the parent.
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    ' FindQuestion gets the group name, the question name, the scratch group and
                    ' the question field. The IsNot Nothing tests further down decide whether an
                    ' answer is copied.
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", LocalQuestionGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
                If Q3_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", LocalQuestionGroup, Q3_Frame_TransomFrameMaterial)
                End If
            End If
            ' Copies an answer only when the question was found by either route; otherwise the QV
            ' string stays Nothing, and code reading it must allow for that.
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q3_Frame_TransomFrameMaterial IsNot Nothing Then
                QV3_Frame_TransomFrameMaterialAnswer = Q3_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is assigned before the init calls because InitQuestions1 reads it and returns
        ''' early when it is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs before the question lookups.
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE129 Window Script "

    ''' <summary>
    ''' Holds only the window and one flag pair; the constructor performs no lookups.
    ''' </summary>
    Private Class WindowInfo_WNPE129
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Flag-pair convention used throughout: the NotSet flag starts True, its CF partner starts
        ''' at the Boolean default False, and the constructor leaves both as they are.
        ''' </summary>
        Public CFNotSet_AcI907Cmto As Boolean = True
        Public CF_AcI907Cmto As Boolean

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

#End Region

#Region " WNPE133 Window Script "

    ''' <summary>
    ''' Same members and flag names as WindowInfo_WNPE129, but a separate class, so a change to one
    ''' does not carry over to the other.
    ''' </summary>
    Private Class WindowInfo_WNPE133
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_AcI907Cmto As Boolean = True
        Public CF_AcI907Cmto As Boolean

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

#End Region

#Region " WNPE137 GrilleApp Script "

    ''' <summary>
    ''' Captures only the window's SeriesID beside two flag pairs; the grille-app data lives in the
    ''' companion GrilleAppInfo_WNPE137.
    ''' </summary>
    Private Class WindowInfo_WNPE137
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Int32
        Public CFNotSet_AcI877Cmto As Boolean = True
        Public CF_AcI877Cmto As Boolean
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        ''' <summary>
        ''' Copies SeriesID once; with a Nothing window, iSeriesID stays 0.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID

        End Sub
        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Grille-app counterpart of WindowInfo_WNPE137: it wraps an AGrilleApp instead of a window and
    ''' copies its GAI once.
    ''' </summary>
    Private Class GrilleAppInfo_WNPE137
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Int32
        ''' <summary>
        ''' Same Nothing guard as the window classes; without a grille app, iGAI stays 0.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If Me.ga Is Nothing Then Return
            Me.iGAI = Me.ga.GAI

        End Sub
        <JitInPKCachingAttribute()> Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class

#End Region

#Region " WNPE141 Window Script "

    ''' <summary>
    ''' Reads questions from two groups, Frame and Unit Type, in two separate init steps, and also
    ''' carries two flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNPE141
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A14I527C1 As Boolean = True
        Public CF_A14I527C1 As Boolean
        Public CFNotSet_A14I527C2 As Boolean = True
        Public CF_A14I527C2 As Boolean
        ''' <summary>
        ''' Each Q field keeps the live Question object, and each QV field keeps the answer backend
        ''' name copied from it during construction.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Q3_Frame_SillExtension As Question
        Public QV3_Frame_SillExtensionAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_SwingOrientation As Question
        Public QV5_UnitType_SwingOrientationAnswer As String

        ''' <summary>
        ''' Frame questions: Sill Type and Sill Extension are each looked up on the window first and
        ''' then, only if still Nothing, through the parent.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q3_Frame_SillExtension = Group1_Frame.Questions("Sill Extension")
            End If
            ' Parent fallback, per question; each of the two questions falls back on its own.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", LocalQuestionGroup, Q2_Frame_SillType)
                End If
                If Q3_Frame_SillExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", LocalQuestionGroup, Q3_Frame_SillExtension)
                End If
            End If
            If Q2_Frame_SillType IsNot Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
            If Q3_Frame_SillExtension IsNot Nothing Then
                QV3_Frame_SillExtensionAnswer = Q3_Frame_SillExtension.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same pattern for the Unit Type group, with its own scratch LocalQuestionGroup, so
        ''' nothing from the Frame lookups carries over.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_SwingOrientation = Group4_UnitType.Questions("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q5_UnitType_SwingOrientation Is Nothing Then
                    ' The parent is searched under the same group name, "Unit Type", as the window
                    ' lookup above, so both routes look for the question in the same-named group.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", LocalQuestionGroup, Q5_UnitType_SwingOrientation)
                End If
            End If
            If Q5_UnitType_SwingOrientation IsNot Nothing Then
                QV5_UnitType_SwingOrientationAnswer = Q5_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The two init steps write disjoint fields, so swapping their order would not change the
        ''' result.
        ''' </summary>
        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

#End Region

#Region " WNPE142 Window Script "

    ''' <summary>
    ''' Reads a single Frame question, "Brickmould or Nail Fin", and stores its backend answer name.
    ''' </summary>
    Private Class WindowInfo_WNPE142
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            ' When the window's own Frame group has no such question, the parent window is asked
            ' for it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", LocalQuestionGroup, Q2_Frame_BrickmouldorNailFin)
                End If
            End If
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE96 Window Script "

    ''' <summary>
    ''' Member for member the same as WindowInfo_WNPE142; edits to the lookup strings must be made
    ''' in both classes to keep them alike.
    ''' </summary>
    Private Class WindowInfo_WNPE96
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", LocalQuestionGroup, Q2_Frame_BrickmouldorNailFin)
                End If
            End If
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE100 Window Script "

    ''' <summary>
    ''' Carries three flag pairs and reads two Hardware questions plus the Unit Type question.
    ''' </summary>
    Private Class WindowInfo_WNPE100
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_ICAP28 As Boolean = True
        Public CF_ICAP28 As Boolean
        Public CFNotSet_AcI621Clt As Boolean = True
        Public CF_AcI621Clt As Boolean
        Public CFNotSet_AcI621Crt As Boolean = True
        Public CF_AcI621Crt As Boolean
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_FinialTypeBallBearingHingesOnly As Question
        Public QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer As String
        ''' <summary>
        ''' The field numbers do not follow group order: Q5 belongs to the Hardware group read in
        ''' InitQuestions1, not to Unit Type.
        ''' </summary>
        Public Q5_Hardware_HingeType As Question
        Public QV5_Hardware_HingeTypeAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                ' The question key includes the parenthetical text, and the same string is
                ' repeated in the parent fallback below, so a rename must change both.
                Q2_Hardware_FinialTypeBallBearingHingesOnly = Group1_Hardware.Questions("Finial Type (Ball-Bearing Hinges Only)")
                Q5_Hardware_HingeType = Group1_Hardware.Questions("Hinge Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Finial Type (Ball-Bearing Hinges Only)", LocalQuestionGroup, Q2_Hardware_FinialTypeBallBearingHingesOnly)
                End If
                If Q5_Hardware_HingeType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", LocalQuestionGroup, Q5_Hardware_HingeType)
                End If
            End If
            If Q2_Hardware_FinialTypeBallBearingHingesOnly IsNot Nothing Then
                QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer = Q2_Hardware_FinialTypeBallBearingHingesOnly.CurrentAnswerBackendName
            End If
            If Q5_Hardware_HingeType IsNot Nothing Then
                QV5_Hardware_HingeTypeAnswer = Q5_Hardware_HingeType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Unit Type group lookup, kept separate from the Hardware step.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                ' "Unit Type" serves as both the group name and the question name, on the window
                ' and in the parent FindQuestion call alike.
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", LocalQuestionGroup, Q4_UnitType_UnitType)
                End If
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

#End Region

#Region " WNPE105 GrilleApp Script "

    ''' <summary>
    ''' Same members and behaviour as WindowInfo_WNPE137: SeriesID plus the same two flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNPE105
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Int32
        Public CFNotSet_AcI877Cmto As Boolean = True
        Public CF_AcI877Cmto As Boolean
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        ''' <summary>
        ''' Copies SeriesID once; it stays 0 when no window was given.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID

        End Sub
        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Same as GrilleAppInfo_WNPE137, copying GAI from the wrapped grille app.
    ''' </summary>
    Private Class GrilleAppInfo_WNPE105
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Int32
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If Me.ga Is Nothing Then Return
            Me.iGAI = Me.ga.GAI

        End Sub
        <JitInPKCachingAttribute()> Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class

#End Region

#Region " WNPE108 Window Script "

    ''' <summary>
    ''' Captures the window's product type and the Transom Frame Material answer, with one flag
    ''' pair.
    ''' </summary>
    Private Class WindowInfo_WNPE108
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0
        Public CFNotSet_ICAP497 As Boolean = True
        Public CF_ICAP497 As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        ''' <summary>
        ''' Copies ProductType; with a Nothing window, iPType keeps its initial value 0.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Single-question lookup: the window's Frame group first, then the parent, then the
        ''' backend answer name is copied if a question was found.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", LocalQuestionGroup, Q2_Frame_TransomFrameMaterial)
                End If
            End If
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 touch disjoint fields, so their relative order does
        ''' not affect the result.
        ''' </summary>
        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE111 Window Script "

    ''' <summary>
    ''' Holds the window and three flag pairs only; the constructor reads nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNPE111
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

#End Region

#Region " WNPE115 Window Script "

    ''' <summary>
    ''' Reads "Custom Exterior Jamb Extension Width" as a backend answer name (a String), unlike
    ''' WindowInfo_WNPE88, which reads its interior width question as a float.
    ''' </summary>
    Private Class WindowInfo_WNPE115
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CustomExteriorJambExtensionWidth As Question
        Public QV2_Frame_CustomExteriorJambExtensionWidthAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_CustomExteriorJambExtensionWidth = Group1_Frame.Questions("Custom Exterior Jamb Extension Width")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", LocalQuestionGroup, Q2_Frame_CustomExteriorJambExtensionWidth)
                End If
            End If
            If Q2_Frame_CustomExteriorJambExtensionWidth IsNot Nothing Then
                QV2_Frame_CustomExteriorJambExtensionWidthAnswer = Q2_Frame_CustomExteriorJambExtensionWidth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE78 Window Script "

    ''' <summary>
    ''' Largest snapshot here: SeriesID, base product type as text, three Glass questions and six
    ''' flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNPE78
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Int32
        Public sBasePType As String
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI755Cmts As Boolean = True
        Public CF_AcI755Cmts As Boolean
        Public CFNotSet_AcI755Cpto As Boolean = True
        Public CF_AcI755Cpto As Boolean
        Public CFNotSet_AcI755CDNO As Boolean = True
        Public CF_AcI755CDNO As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_ExteriorPanelGlassType As Question
        Public QV3_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q4_Glass_InteriorPanelGlassType As Question
        Public QV4_Glass_InteriorPanelGlassTypeAnswer As String
        ''' <summary>
        ''' sBasePType comes from ToString on BaseProductType; with a Nothing window, both iSeriesID
        ''' (0) and sBasePType (Nothing) keep their defaults.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.sBasePType = Me.oWindow.BaseProductType.ToString()
        End Sub
        ''' <summary>
        ''' Reads three Glass questions, and each falls back on its own, so for example Glass Type
        ''' can come from the window while Interior Panel Glass Type comes from the parent.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q3_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                Q4_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If
            ' Only questions still Nothing after the window lookup are passed to the parent's
            ' FindQuestion.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Glass_GlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", LocalQuestionGroup, Q2_Glass_GlassType)
                End If
                If Q3_Glass_ExteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", LocalQuestionGroup, Q3_Glass_ExteriorPanelGlassType)
                End If
                If Q4_Glass_InteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", LocalQuestionGroup, Q4_Glass_InteriorPanelGlassType)
                End If
            End If
            ' Each answer is copied on its own; a missing question leaves only its own QV field as
            ' Nothing.
            If Q2_Glass_GlassType IsNot Nothing Then
                QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Q3_Glass_ExteriorPanelGlassType IsNot Nothing Then
                QV3_Glass_ExteriorPanelGlassTypeAnswer = Q3_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Q4_Glass_InteriorPanelGlassType IsNot Nothing Then
                QV4_Glass_InteriorPanelGlassTypeAnswer = Q4_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' InitOtherFields and InitQuestions1 write disjoint fields; both depend only on oWindow
        ''' having been set first.
        ''' </summary>
        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

#End Region

#Region " WNPE79 Window Script "

    ''' <summary>
    ''' Reads three Unit Type questions: Operation / Venting, Unit Type and Slab Material.
    ''' </summary>
    Private Class WindowInfo_WNPE79
        Public oWindow As WeltaRia.AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperationVenting As Question
        Public QV2_UnitType_OperationVentingAnswer As String
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        Public Q4_UnitType_SlabMaterial As Question
        Public QV4_UnitType_SlabMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                ' As in WindowInfo_WNPE100, "Unit Type" is both the group name and this question's
                ' name.
                Q3_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q4_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", LocalQuestionGroup, Q2_UnitType_OperationVenting)
                End If
                If Q3_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", LocalQuestionGroup, Q3_UnitType_UnitType)
                End If
                If Q4_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", LocalQuestionGroup, Q4_UnitType_SlabMaterial)
                End If
            End If
            If Q2_UnitType_OperationVenting IsNot Nothing Then
                QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
            If Q3_UnitType_UnitType IsNot Nothing Then
                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Q4_UnitType_SlabMaterial IsNot Nothing Then
                QV4_UnitType_SlabMaterialAnswer = Q4_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE87 Window Script "

    ''' <summary>
    ''' Same members and lookup as WindowInfo_WNPE115: the exterior jamb extension width, kept as a
    ''' backend answer name.
    ''' </summary>
    Private Class WindowInfo_WNPE87
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CustomExteriorJambExtensionWidth As Question
        Public QV2_Frame_CustomExteriorJambExtensionWidthAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_CustomExteriorJambExtensionWidth = Group1_Frame.Questions("Custom Exterior Jamb Extension Width")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", LocalQuestionGroup, Q2_Frame_CustomExteriorJambExtensionWidth)
                End If
            End If
            If Q2_Frame_CustomExteriorJambExtensionWidth IsNot Nothing Then
                QV2_Frame_CustomExteriorJambExtensionWidthAnswer = Q2_Frame_CustomExteriorJambExtensionWidth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE88 Window Script "

    ''' <summary>
    ''' Numeric variant of the question pattern: the answer is read as a Single instead of a backend
    ''' name.
    ''' </summary>
    Private Class WindowInfo_WNPE88
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 and keeps that value when neither the window nor its parent has the
        ''' question; if the question is found with a value of 2.5, the field becomes 2.5.
        ''' </summary>
        Public QV2_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group1_Frame.Questions("Custom Interior Jamb Extension Width")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim LocalQuestionGroup As QuestionGroup = Nothing
                If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", LocalQuestionGroup, Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                End If
            End If
            If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric IsNot Nothing Then
                ' CurrentFloatValue replaces the CurrentAnswerBackendName used by the
                ' string-valued classes.
                QV2_Frame_CustomInteriorJambExtensionWidthFloatValue = Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCachingAttribute()> Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

#End Region

#Region " WNPE89 Window Script "

    Private Partial Class WindowInfo_WNPE89
        ''' <summary>
        ''' Partial class; this body declares fields only, with no constructor or init step.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        ''' <summary>
        ''' Holds the interior jamb extension width question; this body declares no matching value
        ''' field, and nothing in it assigns any field.
        ''' </summary>
        Public Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question

    End Class

#End Region

End Class
