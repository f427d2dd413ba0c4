Imports ZALDETIA.ComFoundation
Imports WeltaRia
Imports WeltaRia.ClassLib
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PKLibrary.NonCS_BillOfMaterials

#Region "ParamsInfo classes for Windows"

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Partial Private Class WindowInfo_WNPC407

        ''' <summary>
        ''' The three Screen questions share one group lookup, but each one falls back to the
        ''' parent on its own. One answer can come from this window while another comes from the
        ''' parent.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()

            ' With no window, every field keeps its default: question and group fields stay
            ' Nothing and answer strings stay Nothing.
            If oWindow Is Nothing Then Exit Sub

            Group3_Screen = oWindow.QuestionGroups.GetItemByName("Screen")
            If Not Group3_Screen Is Nothing Then
                Q4_Screen_ScreenSide = Group3_Screen.Questions.GetItemByName("Screen Side")
                Q5_Screen_LumaScreenConfiguration = Group3_Screen.Questions.GetItemByName("Luma Screen Configuration")
                Q6_Screen_ScreenOption = Group3_Screen.Questions.GetItemByName("Screen Option")
            End If
            ' The parent window is asked only for questions this window did not have itself. A
            ' question on the window always wins over the parent's, and the parent's question
            ' is used only as a fallback.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_Screen_ScreenSide Is Nothing Then
                    ' FindQuestion also returns the group it found, but that group is thrown
                    ' away. Group3_Screen holds only this window's own "Screen" group, so it
                    ' can be Nothing while a Screen question field was filled from the parent
                    ' window.
                    Dim Q4_Screen_ScreenSideProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", Q4_Screen_ScreenSideProductGroup, Q4_Screen_ScreenSide)
                End If
                If Q5_Screen_LumaScreenConfiguration Is Nothing Then
                    Dim Q5_Screen_LumaScreenConfigurationProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", Q5_Screen_LumaScreenConfigurationProductGroup, Q5_Screen_LumaScreenConfiguration)
                End If
                If Q6_Screen_ScreenOption Is Nothing Then
                    Dim Q6_Screen_ScreenOptionProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", Q6_Screen_ScreenOptionProductGroup, Q6_Screen_ScreenOption)
                End If
            End If
            ' Each answer is read once, when the object is built. A later change to the
            ' question is not seen until a new info object is made for the window. If the
            ' question is found neither on the window nor on the parent, the answer stays
            ' Nothing, and callers must allow for that.
            If Not Q4_Screen_ScreenSide Is Nothing Then QV4_Screen_ScreenSideAnswer = Q4_Screen_ScreenSide.CurrentAnswerBackendName
            If Not Q5_Screen_LumaScreenConfiguration Is Nothing Then QV5_Screen_LumaScreenConfigurationAnswer = Q5_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
            If Not Q6_Screen_ScreenOption Is Nothing Then QV6_Screen_ScreenOptionAnswer = Q6_Screen_ScreenOption.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Follows the same order as the Screen lookup: the window's own "Frame" group first,
        ''' then the parent window only if the question is still missing.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitQuestions3()

            If oWindow Is Nothing Then Exit Sub

            Group7_Frame = oWindow.QuestionGroups.GetItemByName("Frame")
            If Not Group7_Frame Is Nothing Then
                Q8_Frame_LumaFrameVintage = Group7_Frame.Questions.GetItemByName("Luma Frame Vintage")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q8_Frame_LumaFrameVintage Is Nothing Then
                    Dim Q8_Frame_LumaFrameVintageProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", Q8_Frame_LumaFrameVintageProductGroup, Q8_Frame_LumaFrameVintage)
                End If
            End If
            ' Stays Nothing when no "Luma Frame Vintage" question exists on the window or its
            ' parent.
            If Not Q8_Frame_LumaFrameVintage Is Nothing Then QV8_Frame_LumaFrameVintageAnswer = Q8_Frame_LumaFrameVintage.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' oWindow must be assigned before any Init call, because every Init method exits at
        ''' once when oWindow is Nothing. Plain window fields are cached before the question
        ''' lookups run.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC416

        ''' <summary>
        ''' Caches the series and the glazing method answer for one window.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The CFNotSet flag starts True while its CF_ partner starts False. Nothing in this
        ''' class sets either one, so the two are only meaningful read together.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            ' When the window is Nothing, iSeriesID stays 0. A rule that treats 0 as a real
            ' series would then see a false match.
            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups.GetItemByName("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.GetItemByName("Glazing Method")
            End If
            ' The fallback to the parent runs only when this window has a parent and its own
            ' "Glass" group did not supply the question.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Glass_GlazingMethod Is Nothing Then
                    Dim Q2_Glass_GlazingMethodProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Q2_Glass_GlazingMethodProductGroup, Q2_Glass_GlazingMethod)
                End If
            End If
            ' Read once at build time. This stays Nothing when the question is absent on both
            ' the window and the parent.
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC417

        ''' <summary>
        ''' Holds nothing but the window and two flag pairs. Building it does no lookups at all.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Each CFNotSet flag starts True and its CF_ partner starts False. The constructor
        ''' sets neither, so this class only carries the pairs.
        ''' </summary>
        Public CFNotSet_AcI776CMTO As Boolean = True
        Public CF_AcI776CMTO As Boolean

        Public CFNotSet_AcI776Cpto As Boolean = True
        Public CF_AcI776Cpto As Boolean

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

        End Sub

    End Class

    'This class should contain GrilleApp parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every grilleApp and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from grilleApp and use it many times.
    Private Class GrilleAppInfo_WNPC417

        ''' <summary>
        ''' The grille app counterpart of the window info classes: one per grille app, keyed by
        ''' the same reuse idea.
        ''' </summary>
        Public ga As AGrilleApp
        Public iGAI As Integer

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            ' With no grille app, iGAI stays 0.
            If ga Is Nothing Then Exit Sub
            'Caching the GrilleAppID, which would be used in many disjoint irrelevant blocks
            iGAI = ga.GAI

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal ga As AGrilleApp)

            ' ga must be set before InitOtherFields, which exits early on Nothing.
            Me.ga = ga
            Me.InitOtherFields()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC400

        ''' <summary>
        ''' Caches the series and the interior aluminum base color answer for one window.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_InteriorAluminumBaseColor As Question
        Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            ' Group names are matched as exact strings. A renamed group in the configuration
            ' makes this lookup, and the answer, come back empty.
            Group1_BaseColor = oWindow.QuestionGroups.GetItemByName("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.GetItemByName("Interior Aluminum Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    Dim Q2_BaseColor_InteriorAluminumBaseColorProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Q2_BaseColor_InteriorAluminumBaseColorProductGroup, Q2_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' Stays Nothing when no window or no matching question exists.
            If Not Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC401

        ''' <summary>
        ''' Caches only the series, so building it costs a single property read.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC402

        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC403

        ''' <summary>
        ''' Caches the series, one flag pair and the base color answer.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ''' <summary>
        ''' Starts True while CF_AcI1038CRen starts False. Read the two together.
        ''' </summary>
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups.GetItemByName("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                ' The group and the question share the name "Base Color". The parent lookup
                ' below passes that name twice, with the group name first.
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.GetItemByName("Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_BaseColor_BaseColor Is Nothing Then
                    Dim Q2_BaseColor_BaseColorProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Q2_BaseColor_BaseColorProductGroup, Q2_BaseColor_BaseColor)
                End If
            End If
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC404

        ''' <summary>
        ''' Caches the series, two flag pairs, the glazing method and the glazing vinyl color.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Each CFNotSet flag starts True and its CF_ partner starts False. Nothing in this
        ''' class changes them.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_GlazingVinylColor As Question
        Public QV4_ColorFinish_GlazingVinylColorAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' The two question lookups are independent, and each one falls back to the parent
        ''' separately.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups.GetItemByName("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.GetItemByName("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Glass_GlazingMethod Is Nothing Then
                    Dim Q2_Glass_GlazingMethodProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Q2_Glass_GlazingMethodProductGroup, Q2_Glass_GlazingMethod)
                End If
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()

            If oWindow Is Nothing Then Exit Sub

            ' The group name contains spaces and a slash and must match exactly, as it does in
            ' the parent lookup below.
            Group3_ColorFinish = oWindow.QuestionGroups.GetItemByName("Color / Finish")
            If Not Group3_ColorFinish Is Nothing Then
                Q4_ColorFinish_GlazingVinylColor = Group3_ColorFinish.Questions.GetItemByName("Glazing Vinyl Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_ColorFinish_GlazingVinylColor Is Nothing Then
                    Dim Q4_ColorFinish_GlazingVinylColorProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Glazing Vinyl Color", Q4_ColorFinish_GlazingVinylColorProductGroup, Q4_ColorFinish_GlazingVinylColor)
                End If
            End If
            If Not Q4_ColorFinish_GlazingVinylColor Is Nothing Then QV4_ColorFinish_GlazingVinylColorAnswer = Q4_ColorFinish_GlazingVinylColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' oWindow is set first because every Init step returns early without it. The order of
        ''' the two question steps does not matter, since they touch different fields.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC405

        ''' <summary>
        ''' Caches the series and the exterior aluminum base color answer.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups.GetItemByName("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions.GetItemByName("Exterior Aluminum Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    Dim Q2_BaseColor_ExteriorAluminumBaseColorProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", Q2_BaseColor_ExteriorAluminumBaseColorProductGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If
            If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC395

        ''' <summary>
        ''' Caches the series, the base product type, the base color and the operating panel
        ''' view.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Assigning Nothing gives the default value of ProductTypes. The field keeps that
        ''' default when the window is Nothing.
        ''' </summary>
        Public iBasePType As ProductTypes = Nothing
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' This class caches BaseProductType, not ProductType. WindowInfo_WNPC393 caches
        ''' ProductType, so the two fields can differ for the same window.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID
            'Caching the base product type, which would be used in many disjoint irrelevant blocks
            iBasePType = oWindow.BaseProductType

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups.GetItemByName("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.GetItemByName("Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_BaseColor_BaseColor Is Nothing Then
                    Dim Q2_BaseColor_BaseColorProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Q2_BaseColor_BaseColorProductGroup, Q2_BaseColor_BaseColor)
                End If
            End If
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()

            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups.GetItemByName("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                ' The question name includes the parentheses and must match exactly.
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.GetItemByName("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                    Dim Q4_UnitType_OperatingPanelExteriorViewProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Q4_UnitType_OperatingPanelExteriorViewProductGroup, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC396

        ''' <summary>
        ''' Caches the series, lock type, product branding and base color for one window.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_ProductBranding As Question
        Public QV4_UnitType_ProductBrandingAnswer As String
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Each of the three question steps looks in its own group first and then, if the
        ''' question is still missing, in the parent. They are independent of one another.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_Hardware = oWindow.QuestionGroups.GetItemByName("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.GetItemByName("Lock Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Hardware_LockType Is Nothing Then
                    Dim Q2_Hardware_LockTypeProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Q2_Hardware_LockTypeProductGroup, Q2_Hardware_LockType)
                End If
            End If
            If Not Q2_Hardware_LockType Is Nothing Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()

            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups.GetItemByName("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_ProductBranding = Group3_UnitType.Questions.GetItemByName("Product Branding")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_UnitType_ProductBranding Is Nothing Then
                    Dim Q4_UnitType_ProductBrandingProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", Q4_UnitType_ProductBrandingProductGroup, Q4_UnitType_ProductBranding)
                End If
            End If
            If Not Q4_UnitType_ProductBranding Is Nothing Then QV4_UnitType_ProductBrandingAnswer = Q4_UnitType_ProductBranding.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions3()

            If oWindow Is Nothing Then Exit Sub

            Group5_BaseColor = oWindow.QuestionGroups.GetItemByName("Base Color")
            If Not Group5_BaseColor Is Nothing Then
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions.GetItemByName("Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q6_BaseColor_BaseColor Is Nothing Then
                    Dim Q6_BaseColor_BaseColorProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Q6_BaseColor_BaseColorProductGroup, Q6_BaseColor_BaseColor)
                End If
            End If
            If Not Q6_BaseColor_BaseColor Is Nothing Then QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' oWindow must be assigned before the Init calls, or every one of them exits early and
        ''' leaves the fields at their defaults.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC397

        ''' <summary>
        ''' Caches only the series.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC399

        ''' <summary>
        ''' Caches only the series.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC398

        ''' <summary>
        ''' Caches the series and the paint answer.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            'Caching the SeriesID, which would be used in many disjoint irrelevant blocks
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            ' Uses the same "Color / Finish" group name as the glazing vinyl color lookup. The
            ' string must match exactly.
            Group1_ColorFinish = oWindow.QuestionGroups.GetItemByName("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions.GetItemByName("Paint")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_ColorFinish_Paint Is Nothing Then
                    Dim Q2_ColorFinish_PaintProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", Q2_ColorFinish_PaintProductGroup, Q2_ColorFinish_Paint)
                End If
            End If
            If Not Q2_ColorFinish_Paint Is Nothing Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC387

        ''' <summary>
        ''' Caches only the weatherstrip color answer. There is no InitOtherFields step, so no
        ''' series is read.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups.GetItemByName("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_WeatherstripColor = Group1_Frame.Questions.GetItemByName("Weatherstrip Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    Dim Q2_Frame_WeatherstripColorProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", Q2_Frame_WeatherstripColorProductGroup, Q2_Frame_WeatherstripColor)
                End If
            End If
            If Not Q2_Frame_WeatherstripColor Is Nothing Then QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Only oWindow and one question step. If oWindow is Nothing, the answer stays Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitQuestions1()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Private Class WindowInfo_WNPC392

        ''' <summary>
        ''' Caches a numeric answer instead of a backend name, so the stored value is a Single
        ''' rather than a String.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 and stays -1 when there is no window or no "Jamb Width" question on the
        ''' window or its parent. Unlike the string answers, the empty case here is -1, not
        ''' Nothing.
        ''' </summary>
        Public QV2_Frame_JambWidthFloatValue As Single = -1

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups.GetItemByName("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidthFreeNumeric = Group1_Frame.Questions.GetItemByName("Jamb Width")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Frame_JambWidthFreeNumeric Is Nothing Then
                    Dim Q2_Frame_JambWidthFreeNumericProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Q2_Frame_JambWidthFreeNumericProductGroup, Q2_Frame_JambWidthFreeNumeric)
                End If
            End If
            ' Read once at build time from CurrentFloatValue. A later change to the jamb width
            ' is not seen until the object is rebuilt.
            If Not Q2_Frame_JambWidthFreeNumeric Is Nothing Then QV2_Frame_JambWidthFloatValue = Q2_Frame_JambWidthFreeNumeric.CurrentFloatValue

        End Sub

        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            Me.InitQuestions1()

        End Sub

    End Class

    'This class should contain Window parameters which are commonly used by various parameter calculations.  
    'This class objects are created once for every window and cached in a dictionary for reuse.  
    'We can add any field to this class, which we would like to extract from window and use it many times.
    Partial Private Class WindowInfo_WNPC393

        ''' <summary>
        ''' Caches the product type and the operating panel view for one window.
        ''' </summary>
        Public oWindow As AWindow
        Public iPType As ProductTypes
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Exit Sub
            ' Uses ProductType, not BaseProductType. If the window is Nothing, iPType keeps
            ' the default of ProductTypes.
            iPType = oWindow.ProductType

        End Sub

        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.GetItemByName("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.GetItemByName("Operating Panel (Exterior View)")
            End If
            ' The parent window is asked only when this window's own "Unit Type" group did not
            ' supply the question.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    Dim Q2_UnitType_OperatingPanelExteriorViewProductGroup As QuestionGroup = Nothing
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Q2_UnitType_OperatingPanelExteriorViewProductGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' Stays Nothing when the question is found nowhere.
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

        End Sub

    End Class

#End Region

End Class
