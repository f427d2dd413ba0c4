Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials


    '---------------------------------------------------------
    Private Partial Class WindowInfo_WNAIV478
        ''' <summary>
        ''' Fills the colour and finish question references and their answers. Each question is
        ''' first looked up in this unit's own "Color / Finish" group. Only those still Nothing
        ''' afterwards are asked of the parent unit, so a question on the unit itself always takes
        ''' precedence over the parent's.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' This reads the field, not a parameter, so the constructor must assign oWindow before
            ' calling here. With no window, every group, question and answer field keeps its
            ' default of Nothing.
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            ' The group can be absent. In that case every question here stays Nothing and is left
            ' to the parent lookup below.
            If Not IsNothing(Group1_ColorFinish) Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")        '...question Paint
                Q3_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")        '...question Frame Options Color
                Q4_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")        '...question Exterior Paint Color
                Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")        '...question Exterior Color
                Q6_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")        '...question Paint Color
                Q7_ColorFinish_ScreenColor = Group1_ColorFinish.Questions("Screen Color")        '...question Screen Color
                Q17_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")        '...question Interior Color
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                ' One scratch variable is shared by every FindQuestion call in this block. Its
                ' value is not read afterwards here, so reusing it between lookups has no effect
                ' on which questions are found.
                Dim gg As QuestionGroup = Nothing
                ' This is skipped when the unit's own group supplied the question. It still runs
                ' when the group exists but lacks this one question.
                If IsNothing(Q2_ColorFinish_Paint) Then
                    ' The first argument is the group name and the second the question name. Both
                    ' must match the configured spelling exactly, just like the direct lookup
                    ' above.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", gg, Q2_ColorFinish_Paint)        '...question Paint
                End If
                If IsNothing(Q3_ColorFinish_FrameOptionsColor) Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", gg, Q3_ColorFinish_FrameOptionsColor)        '...question Frame Options Color
                End If
                If IsNothing(Q4_ColorFinish_ExteriorPaintColor) Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", gg, Q4_ColorFinish_ExteriorPaintColor)        '...question Exterior Paint Color
                End If
                If IsNothing(Q5_ColorFinish_ExteriorColor) Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", gg, Q5_ColorFinish_ExteriorColor)        '...question Exterior Color
                End If
                If IsNothing(Q6_ColorFinish_PaintColor) Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", gg, Q6_ColorFinish_PaintColor)        '...question Paint Color
                End If
                If IsNothing(Q7_ColorFinish_ScreenColor) Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", gg, Q7_ColorFinish_ScreenColor)        '...question Screen Color
                End If
                If IsNothing(Q17_ColorFinish_InteriorColor) Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", gg, Q17_ColorFinish_InteriorColor)        '...question Interior Color
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_ColorFinish_Paint) Then
                ' Answers are read only after the parent fallback, so a question inherited from
                ' the parent also yields its answer. When neither unit has the question, the
                ' answer field stays Nothing rather than an empty string. The value is taken once
                ' at construction, so later answer changes on the window only show up in a newly
                ' built info object.
                QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q3_ColorFinish_FrameOptionsColor) Then
                QV3_ColorFinish_FrameOptionsColorAnswer = Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q4_ColorFinish_ExteriorPaintColor) Then
                QV4_ColorFinish_ExteriorPaintColorAnswer = Q4_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q5_ColorFinish_ExteriorColor) Then
                QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q6_ColorFinish_PaintColor) Then
                QV6_ColorFinish_PaintColorAnswer = Q6_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q7_ColorFinish_ScreenColor) Then
                QV7_ColorFinish_ScreenColorAnswer = Q7_ColorFinish_ScreenColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q17_ColorFinish_InteriorColor) Then
                QV17_ColorFinish_InteriorColorAnswer = Q17_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Same lookup pattern for the "Base Color" group: own group first, then the parent for
        ''' whatever is still missing, then the answers.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group8_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not IsNothing(Group8_BaseColor) Then
                Q9_BaseColor_BaseColor = Group8_BaseColor.Questions("Base Color")        '...question Base Color
                Q10_BaseColor_ExteriorAluminumBaseColor = Group8_BaseColor.Questions("Exterior Aluminum Base Color")        '...question Exterior Aluminum Base Color
                Q13_BaseColor_InteriorAluminumBaseColor = Group8_BaseColor.Questions("Interior Aluminum Base Color")        '...question Interior Aluminum Base Color
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q9_BaseColor_BaseColor) Then
                    ' The group and the question share the name "Base Color". The first argument
                    ' selects the group and the second the question.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", gg, Q9_BaseColor_BaseColor)        '...question Base Color
                End If
                If IsNothing(Q10_BaseColor_ExteriorAluminumBaseColor) Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", gg, Q10_BaseColor_ExteriorAluminumBaseColor)        '...question Exterior Aluminum Base Color
                End If
                If IsNothing(Q13_BaseColor_InteriorAluminumBaseColor) Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", gg, Q13_BaseColor_InteriorAluminumBaseColor)        '...question Interior Aluminum Base Color
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q9_BaseColor_BaseColor) Then
                QV9_BaseColor_BaseColorAnswer = Q9_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q10_BaseColor_ExteriorAluminumBaseColor) Then
                QV10_BaseColor_ExteriorAluminumBaseColorAnswer = Q10_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q13_BaseColor_InteriorAluminumBaseColor) Then
                QV13_BaseColor_InteriorAluminumBaseColorAnswer = Q13_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Same lookup pattern for the "Screen" group.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group11_Screen = oWindow.QuestionGroups("Screen")
            If Not IsNothing(Group11_Screen) Then
                ' This question name ends in a space, and the lookup matches it exactly. The
                ' parent lookup below uses the same string, so the two spellings must be kept
                ' identical or the fallback will look for a different question.
                Q12_Screen_SliderScreenColor = Group11_Screen.Questions("Slider Screen Color ")        '...question Slider Screen Color 
                Q16_Screen_LumaScreenConfiguration = Group11_Screen.Questions("Luma Screen Configuration")        '...question Luma Screen Configuration
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q12_Screen_SliderScreenColor) Then
                    ' The trailing space must match the direct lookup above.
                    oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", gg, Q12_Screen_SliderScreenColor)        '...question Slider Screen Color 
                End If
                If IsNothing(Q16_Screen_LumaScreenConfiguration) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", gg, Q16_Screen_LumaScreenConfiguration)        '...question Luma Screen Configuration
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q12_Screen_SliderScreenColor) Then
                QV12_Screen_SliderScreenColorAnswer = Q12_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q16_Screen_LumaScreenConfiguration) Then
                QV16_Screen_LumaScreenConfigurationAnswer = Q16_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Same lookup pattern for the single "Complete Door" question in the "Frame" group. Its
        ''' answer stays Nothing if neither this unit nor its parent has the question.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions4()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group14_Frame = oWindow.QuestionGroups("Frame")
            If Not IsNothing(Group14_Frame) Then
                Q15_Frame_CompleteDoor = Group14_Frame.Questions("Complete Door")        '...question Complete Door
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q15_Frame_CompleteDoor) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", gg, Q15_Frame_CompleteDoor)        '...question Complete Door
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q15_Frame_CompleteDoor) Then
                QV15_Frame_CompleteDoorAnswer = Q15_Frame_CompleteDoor.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' The window is stored first because every Init method reads Me.oWindow rather than the
        ''' parameter. Derived fields are filled before questions. The four question methods each
        ''' touch only their own fields, so they do not depend on one another's results.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            '...populate non-question derived variables (if any)
            InitOtherFields()

            '...init direct question accessors and question answer variables
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the series ID and the "Product Branding" answer from the "Unit Type" group for one
    ''' unit.
    ''' </summary>
    Private Class WindowInfo_WNAIV936

        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        '---------------------------------------------------------
        Public CFNotSet_IsClientA9615 As Boolean = True
        Public CF_IsClientA9615 As Boolean
        Public Group1_UnitType As QuestionGroup        '...question group "Unit Type"
        Public Q2_UnitType_ProductBranding As Question        '...question Product Branding
        Public QV2_UnitType_ProductBrandingAnswer As String        '...question Product Branding answer value

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With no window, iSeriesID stays 0 and no question lookup happens.
            If IsNothing(oWindow) Then Return

            ' This is read once at construction and not refreshed afterwards.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Without a window, the group, question and answer all stay Nothing.
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not IsNothing(Group1_UnitType) Then
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")        '...question Product Branding
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                ' This is consulted only when the unit has no "Unit Type" group or that group
                ' lacks "Product Branding".
                If IsNothing(Q2_UnitType_ProductBranding) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", gg, Q2_UnitType_ProductBranding)        '...question Product Branding
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_UnitType_ProductBranding) Then
                ' This is a single read at construction. It stays Nothing when neither this unit
                ' nor its parent has the question.
                QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' The window must be assigned before both Init calls, since they read the field.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            '...populate non-question derived variables (if any)
            InitOtherFields()

            '...init direct question accessors and question answer variables
            InitQuestions1()
        End Sub
    End Class

    '-----------------------------------------------------------
    Private Class WindowInfo_WNAIV623

        ''' <summary>
        ''' Holds series ID, base product type text, and answers from the "Unit Type", "Frame" and
        ''' "Screen" groups for one unit.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sBasePType As String

        '-------------------Unit Type----------------------------
        Public Group1_UnitType As QuestionGroup       '...question group "Unit Type"
        Public Q2_UnitType_SwingOrientation As Question       '...question Swing Orientation
        Public QV2_UnitType_SwingOrientationAnswer As String       '...question Swing Orientation answer value
        Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As Question       '...question Show Additional Options  (Internal Only)
        Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String       '...question Show Additional Options  (Internal Only) answer value
        Public Q6_UnitType_UnitType As Question       '...question Unit Type
        Public QV6_UnitType_UnitTypeAnswer As String       '...question Unit Type answer value

        '-------------------Frame--------------------------------
        Public Group3_Frame As QuestionGroup       '...question group "Frame"
        Public Q4_Frame_SillType As Question       '...question Sill Type
        Public QV4_Frame_SillTypeAnswer As String       '...question Sill Type answer value

        '-------------------Screen-------------------------------
        Public Group7_Screen As QuestionGroup       '...question group "Screen"
        Public Q8_Screen_DMAScreenVintage As Question       '...question DMA Screen Vintage
        Public QV8_Screen_DMAScreenVintageAnswer As String       '...question DMA Screen Vintage answer value

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With no window, iSeriesID stays 0 and sBasePType stays Nothing rather than an empty
            ' string.
            If IsNothing(oWindow) Then Return

            iSeriesID = oWindow.SeriesID
            ' This is the text form of BaseProductType, not ProductType. It is taken once at
            ' construction.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' As in the other classes, the unit's own group is searched first and the parent only
            ' for questions still Nothing.
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not IsNothing(Group1_UnitType) Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")        '...question Swing Orientation
                ' This name has two spaces before "(Internal Only)". The direct lookup and the
                ' parent lookup below must keep that exact spelling to find the same question.
                Q5_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")        '...question Show Additional Options  (Internal Only)
                Q6_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")        '...question Unit Type
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q2_UnitType_SwingOrientation) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", gg, Q2_UnitType_SwingOrientation)        '...question Swing Orientation
                End If
                If IsNothing(Q5_UnitType_ShowAdditionalOptionsInternalOnly) Then
                    ' Same double space as the direct lookup above.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", gg, Q5_UnitType_ShowAdditionalOptionsInternalOnly)        '...question Show Additional Options  (Internal Only)
                End If
                If IsNothing(Q6_UnitType_UnitType) Then
                    ' The group and the question are both named "Unit Type". The first argument is
                    ' the group and the second the question.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", gg, Q6_UnitType_UnitType)        '...question Unit Type
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_UnitType_SwingOrientation) Then
                ' Each answer is read independently, so a unit may end up with some answers from
                ' itself and others from its parent.
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q5_UnitType_ShowAdditionalOptionsInternalOnly) Then
                QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q6_UnitType_UnitType) Then
                QV6_UnitType_UnitTypeAnswer = Q6_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Not IsNothing(Group3_Frame) Then
                Q4_Frame_SillType = Group3_Frame.Questions("Sill Type")        '...question Sill Type
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q4_Frame_SillType) Then
                    ' The "Sill Type" answer falls back to the parent the same way as the other
                    ' questions.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", gg, Q4_Frame_SillType)        '...question Sill Type
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q4_Frame_SillType) Then
                QV4_Frame_SillTypeAnswer = Q4_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group7_Screen = oWindow.QuestionGroups("Screen")
            If Not IsNothing(Group7_Screen) Then
                Q8_Screen_DMAScreenVintage = Group7_Screen.Questions("DMA Screen Vintage")        '...question DMA Screen Vintage
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q8_Screen_DMAScreenVintage) Then
                    ' The "DMA Screen Vintage" answer falls back to the parent the same way as the
                    ' other questions.
                    oWindow.ParentWindow.FindQuestion("Screen", "DMA Screen Vintage", gg, Q8_Screen_DMAScreenVintage)        '...question DMA Screen Vintage
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q8_Screen_DMAScreenVintage) Then
                QV8_Screen_DMAScreenVintageAnswer = Q8_Screen_DMAScreenVintage.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            ' The window is stored before the Init calls, which read the field. The three groups
            ' are filled independently of one another.
            Me.oWindow = oWindow
            '...populate non-question derived variables (if any)
            InitOtherFields()

            '...init direct question accessors and question answer variables
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV879

        ''' <summary>
        ''' Holds only the unit's base product type. No questions are looked up by this class.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' The value 0 is kept when no window is given.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = 0

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If IsNothing(oWindow) Then Return

            ' This reads BaseProductType. WindowInfo_WNAIV526 reads ProductType instead, so the
            ' two classes can hold different values for the same unit.
            iBasePType = oWindow.BaseProductType
        End Sub


        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            '...populate non-question derived variables (if any)
            InitOtherFields()

        End Sub
    End Class

    '-----------------------------------------------------------
    Private Class WindowInfo_WNAIV845

        ''' <summary>
        ''' Holds series ID and the "Screen Mesh" answer from the "Screen" group for one unit.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Screen As QuestionGroup       '...question group "Screen"
        Public Q2_Screen_ScreenMesh As Question       '...question Screen Mesh
        Public QV2_Screen_ScreenMeshAnswer As String       '...question Screen Mesh answer value

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If IsNothing(oWindow) Then Return

            ' This stays 0 when no window is given.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not IsNothing(Group1_Screen) Then
                Q2_Screen_ScreenMesh = Group1_Screen.Questions("Screen Mesh")        '...question Screen Mesh
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q2_Screen_ScreenMesh) Then
                    ' This is reached only when the unit has no "Screen" group or that group lacks
                    ' "Screen Mesh".
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Mesh", gg, Q2_Screen_ScreenMesh)        '...question Screen Mesh
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_Screen_ScreenMesh) Then
                QV2_Screen_ScreenMeshAnswer = Q2_Screen_ScreenMesh.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            '...populate non-question derived variables (if any)
            InitOtherFields()

            '...init direct question accessors and question answer variables
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV644

        ''' <summary>
        ''' Holds only the "Screen Option" answer. There are no derived fields, so the constructor
        ''' goes straight to the question lookup.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_Screen As QuestionGroup       '...question group "Screen"
        Public Q2_Screen_ScreenOption As Question       '...question Screen Option
        Public QV2_Screen_ScreenOptionAnswer As String       '...question Screen Option answer value

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not IsNothing(Group1_Screen) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")        '...question Screen Option
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q2_Screen_ScreenOption) Then
                    ' This is reached only when the unit's own "Screen" group is absent or lacks
                    ' "Screen Option".
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", gg, Q2_Screen_ScreenOption)        '...question Screen Option
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_Screen_ScreenOption) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            ' No InitOtherFields call is needed here because this class stores nothing but the
            ' window and the question.
            Me.oWindow = oWindow
            '...init direct question accessors and question answer variables
            InitQuestions1()

        End Sub
    End Class

    '--------------------------------------------------------------
    Private Class WindowInfo_WNAIV526

        ''' <summary>
        ''' Holds the unit's ProductType and the "Frame Thickness" answer. ProductType is distinct
        ''' from the BaseProductType used by some other classes.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' The value 0 is kept when no window is given.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        Public Group1_Frame As QuestionGroup       '...question group "Frame"
        Public Q2_Frame_FrameThickness As Question       '...question Frame Thickness
        Public QV2_Frame_FrameThicknessAnswer As String       '...question Frame Thickness answer value

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If IsNothing(oWindow) Then Return

            ' This reads ProductType, not BaseProductType.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not IsNothing(Group1_Frame) Then
                Q2_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")        '...question Frame Thickness
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q2_Frame_FrameThickness) Then
                    ' The parent supplies "Frame Thickness" only when the unit itself does not
                    ' have it.
                    oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", gg, Q2_Frame_FrameThickness)        '...question Frame Thickness
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_Frame_FrameThickness) Then
                QV2_Frame_FrameThicknessAnswer = Q2_Frame_FrameThickness.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            '...populate non-question derived variables (if any)
            InitOtherFields()

            '...init direct question accessors and question answer variables
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowInfo_WNAIV240

        ''' <summary>
        ''' Holds the base product type both as the typed value and as text, plus answers from the
        ''' "Unit Type" and "Screen" groups.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iBasePType As WeltaRia.ProductTypes = 0
        Public sBasePType As String

        '------------------Unit Type-----------------------------
        Public Group1_UnitType As QuestionGroup       '...question group "Unit Type"
        Public Q2_UnitType_OperationVenting As Question       '...question Operation / Venting
        Public QV2_UnitType_OperationVentingAnswer As String       '...question Operation / Venting answer value
        Public Q3_UnitType_OperatingPanelExteriorView As Question       '...question Operating Panel (Exterior View)
        Public QV3_UnitType_OperatingPanelExteriorViewAnswer As String       '...question Operating Panel (Exterior View) answer value

        '------------------Screen--------------------------------
        Public Group4_Screen As QuestionGroup       '...question group "Screen"
        Public Q5_Screen_ScreenSide As Question       '...question Screen Side
        Public QV5_Screen_ScreenSideAnswer As String       '...question Screen Side answer value

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With no window, iBasePType stays 0 and sBasePType stays Nothing.
            If IsNothing(oWindow) Then Return

            ' Both fields are read from the same property at construction, so they describe the
            ' same value at that moment.
            iBasePType = oWindow.BaseProductType
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not IsNothing(Group1_UnitType) Then
                ' The slash and spaces in "Operation / Venting" are part of the name and must
                ' match exactly in both this lookup and the parent lookup.
                Q2_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")        '...question Operation / Venting
                ' The parentheses in this name are matched literally, as in the parent lookup
                ' below.
                Q3_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")        '...question Operating Panel (Exterior View)
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q2_UnitType_OperationVenting) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", gg, Q2_UnitType_OperationVenting)        '...question Operation / Venting
                End If
                If IsNothing(Q3_UnitType_OperatingPanelExteriorView) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", gg, Q3_UnitType_OperatingPanelExteriorView)        '...question Operating Panel (Exterior View)
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_UnitType_OperationVenting) Then
                QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
            If Not IsNothing(Q3_UnitType_OperatingPanelExteriorView) Then
                QV3_UnitType_OperatingPanelExteriorViewAnswer = Q3_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group4_Screen = oWindow.QuestionGroups("Screen")
            If Not IsNothing(Group4_Screen) Then
                Q5_Screen_ScreenSide = Group4_Screen.Questions("Screen Side")        '...question Screen Side
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q5_Screen_ScreenSide) Then
                    ' The "Screen Side" answer falls back to the parent only when the unit's own
                    ' "Screen" group does not supply it.
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", gg, Q5_Screen_ScreenSide)        '...question Screen Side
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q5_Screen_ScreenSide) Then
                QV5_Screen_ScreenSideAnswer = Q5_Screen_ScreenSide.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            ' The window is stored before the Init calls, which read the field.
            Me.oWindow = oWindow
            '...populate non-question derived variables (if any)
            InitOtherFields()

            '...init direct question accessors and question answer variables
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    '----------------------------------------------------------------------
    Private Class WindowInfo_WNAIV671

        ''' <summary>
        ''' Holds series ID, the product type as text, and answers from the "Unit Type" and "Frame"
        ''' groups for one unit.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sPType As String

        '------------------------------------------------------
        Public CFNotSet_AcI240Cl As Boolean = True
        Public CF_AcI240Cl As Boolean

        '------------------------------------------------------
        Public CFNotSet_AcI240Cr As Boolean = True
        Public CF_AcI240Cr As Boolean

        '---------------------- Unit Type -----------------------
        Public Group1_UnitType As QuestionGroup       '...question group "Unit Type"
        Public Q2_UnitType_SwingOrientation As Question       '...question Swing Orientation
        Public QV2_UnitType_SwingOrientationAnswer As String       '...question Swing Orientation answer value

        '---------------------- Frame ---------------------------
        Public Group3_Frame As QuestionGroup       '...question group "Frame"
        Public Q4_Frame_CompleteDoor As Question       '...question Complete Door
        Public QV4_Frame_CompleteDoorAnswer As String       '...question Complete Door answer value

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With no window, iSeriesID stays 0 and sPType stays Nothing.
            If IsNothing(oWindow) Then Return

            iSeriesID = oWindow.SeriesID
            ' This class stores ProductType as text, whereas WindowInfo_WNAIV623 and
            ' WindowInfo_WNAIV240 store BaseProductType as text.
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not IsNothing(Group1_UnitType) Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")        '...question Swing Orientation
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q2_UnitType_SwingOrientation) Then
                    ' The parent supplies "Swing Orientation" only when the unit itself lacks it.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", gg, Q2_UnitType_SwingOrientation)        '...question Swing Orientation
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q2_UnitType_SwingOrientation) Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If IsNothing(oWindow) Then Return

            '...init questions from the first group
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Not IsNothing(Group3_Frame) Then
                Q4_Frame_CompleteDoor = Group3_Frame.Questions("Complete Door")        '...question Complete Door
            End If

            '...look for missing questions in the other groups
            If Not IsNothing(oWindow.ParentWindow) Then
                Dim gg As QuestionGroup = Nothing
                If IsNothing(Q4_Frame_CompleteDoor) Then
                    ' The parent supplies "Complete Door" only when the unit itself lacks it.
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", gg, Q4_Frame_CompleteDoor)        '...question Complete Door
                End If
            End If

            '...get answer values for each question (if the question is present)
            If Not IsNothing(Q4_Frame_CompleteDoor) Then
                QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            ' The window is stored before the Init calls, which read the field.
            Me.oWindow = oWindow
            '...populate non-question derived variables (if any)
            InitOtherFields()

            '...init direct question accessors and question answer variables
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Private Partial Class WindowInfo_WNAIV260

        ''' <summary>
        ''' Holds series ID, product type and base product type for one unit, both typed and as
        ''' text, plus question and dimension fields.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sBasePType As String

        '-------------------------------------------------------------
        Public CF_A11I546C1l As Boolean

        '-------------------------------------------------------------
        Public CF_A11I546C1r As Boolean

        '-------------------------------------------------------------
        Public CF_A11I546C2r As Boolean

        '-------------------------------------------------------------
        Public CF_A11I546C2l As Boolean

        '-------------------------------------------------------------
        Public CF_A11I546C3l As Boolean

        '-------------------------------------------------------------
        Public CF_A11I546C3r As Boolean
        Public Group2_UnitType As QuestionGroup       '...question group "Unit Type"
        Public Q3_UnitType_OperatingPanelExteriorView As Question       '...question Operating Panel (Exterior View)
        Public QV3_UnitType_OperatingPanelExteriorViewAnswer As String       '...question Operating Panel (Exterior View) answer value
        Public Q4_UnitType_ShowAdditionalOptionsInternalOnly As Question       '...question Show Additional Options  (Internal Only)
        Public QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String       '...question Show Additional Options  (Internal Only) answer value
        Public Q5_UnitType_UnitType As Question       '...question Unit Type
        Public QV5_UnitType_UnitTypeAnswer As String       '...question Unit Type answer value
        Public Group6_Screen As QuestionGroup       '...question group "Screen"
        Public Q7_Screen_DMAScreenVintage As Question       '...question DMA Screen Vintage
        Public QV7_Screen_DMAScreenVintageAnswer As String       '...question DMA Screen Vintage answer value
        Public D1_CallWidthFree As Dimension       '...free dimension Call Width

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With no window, iSeriesID, iPType and iBasePType stay 0 and sBasePType stays
            ' Nothing.
            If IsNothing(oWindow) Then Return

            iSeriesID = oWindow.SeriesID
            ' ProductType and BaseProductType are read separately and can differ, so callers must
            ' pick the one they need.
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            ' This is the text form of the same value stored in iBasePType on the line above.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

    End Class

End Class
