' Builds per-window caches nested in the bill-of-materials script class, so later code can read
' plain fields instead of querying the window again. Each WindowInfo class takes an AWindow and
' runs its Init methods in order from the constructor, and every Init method returns at once when
' the window is Nothing. The InitOtherFields methods shown here copy the series ID and the text of
' the base product type, and two of them also copy the product type. Each question lookup tries
' the window's own named group first. Any question still unresolved is then looked up on the
' parent window through FindQuestion, when a parent exists. Answer names are copied only after
' both lookups, so each QV string holds the answer as it stood when the object was built.
Option Strict Off
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    '--------------------------------------------------------------------------------
    'Structure to hold window-specific info (so we only need to calculate it once).  Basically,
    ' we can use these structures in lieu of querying Paradigm for qty, usercode, price, answer,
    ' etc. everytime we need it.
    '--------------------------------------------------------------------------------
    Partial Private Class WindowInfo_WNAIV32
        ''' <summary>
        ''' Holds the zero value of ProductTypes until something assigns a real product type.
        ''' </summary>
        Public iPType As ProductTypes = 0
        '----------------------
        'Question Info (for non-option questions)
        '----------------------

        '--- Color / Finish Question Group ---

        '--- Unit Type Question Group ---

        '--- Frame Question Group ---

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Returning here leaves every Color / Finish question and answer field at Nothing. The
            ' constructor still calls the next Init methods, and they return the same way, so a
            ' Nothing window yields an object holding only defaults.
            If oWindow Is Nothing Then Exit Sub

            '--- Color / Finish Question Group ---
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            ' Guards the Item reads below. When the window has no Color / Finish group, all eleven
            ' question fields stay Nothing at this point and are left for the parent lookup to
            ' fill.
            If Not (Group1_ColorFinish Is Nothing) Then
                ' The Q numbers are not grouped by question group in this class. Q6 and Q10 belong
                ' to Unit Type, Q12 to Frame, and Q2 to Q4, Q7 to Q9 and Q13 to Q17 to Color /
                ' Finish. Use the group name in the field, not the number, to find where a
                ' question is set.
                Q2_ColorFinish_Color = Group1_ColorFinish.Questions.Item("Color")
                Q3_ColorFinish_Paint = Group1_ColorFinish.Questions.Item("Paint")
                Q4_ColorFinish_InteriorSlabColor = Group1_ColorFinish.Questions.Item("Interior Slab Color")
                Q7_ColorFinish_PaintColor = Group1_ColorFinish.Questions.Item("Paint Color")
                Q8_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions.Item("Interior Paint Color")
                Q9_ColorFinish_InteriorColor = Group1_ColorFinish.Questions.Item("Interior Color")
                Q13_ColorFinish_InteriorFiberglassSlabPainting = Group1_ColorFinish.Questions.Item("Interior Fiberglass Slab Painting")
                Q14_ColorFinish_Stain = Group1_ColorFinish.Questions.Item("Stain")
                Q15_ColorFinish_Stainingmode = Group1_ColorFinish.Questions.Item("Staining mode")
                Q16_ColorFinish_InteriorStainColor = Group1_ColorFinish.Questions.Item("Interior Stain Color")
                Q17_ColorFinish_FactoryStainColor = Group1_ColorFinish.Questions.Item("Factory Stain Color")
            End If
            ' This fallback only searches the parent for fields that are still Nothing, so a
            ' question the window supplies itself always wins over the parent's question of the
            ' same name.
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' A scratch holder passed to every FindQuestion call in this block. Nothing reads
                ' it afterwards, so it does not matter that each call overwrites it.
                Dim qgTemp As QuestionGroup = Nothing
                '--- Color / Finish Question Group ---
                If Q2_ColorFinish_Color Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Color", qgTemp, Q2_ColorFinish_Color)
                ' Example: a window whose own Color / Finish group lacks Paint but whose parent
                ' has one ends up with Q3 set by this call. The Paint answer is then cached below
                ' exactly as if it had been found locally.
                If Q3_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qgTemp, Q3_ColorFinish_Paint)
                If Q4_ColorFinish_InteriorSlabColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color", qgTemp, Q4_ColorFinish_InteriorSlabColor)
                If Q7_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qgTemp, Q7_ColorFinish_PaintColor)
                If Q8_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", qgTemp, Q8_ColorFinish_InteriorPaintColor)
                If Q9_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", qgTemp, Q9_ColorFinish_InteriorColor)
                If Q13_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", qgTemp, Q13_ColorFinish_InteriorFiberglassSlabPainting)
                If Q14_ColorFinish_Stain Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", qgTemp, Q14_ColorFinish_Stain)
                If Q15_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", qgTemp, Q15_ColorFinish_Stainingmode)
                If Q16_ColorFinish_InteriorStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Stain Color", qgTemp, Q16_ColorFinish_InteriorStainColor)
                If Q17_ColorFinish_FactoryStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Factory Stain Color", qgTemp, Q17_ColorFinish_FactoryStainColor)
            End If
            ' Answers are read only after both lookups, so questions found on the parent also get
            ' their answers cached. A question found on neither window leaves its QV string at
            ' Nothing, which callers must allow for.
            If Not (Q2_ColorFinish_Color Is Nothing) Then QV2_ColorFinish_ColorAnswer = Q2_ColorFinish_Color.CurrentAnswerBackendName
            If Not (Q3_ColorFinish_Paint Is Nothing) Then QV3_ColorFinish_PaintAnswer = Q3_ColorFinish_Paint.CurrentAnswerBackendName
            If Not (Q4_ColorFinish_InteriorSlabColor Is Nothing) Then QV4_ColorFinish_InteriorSlabColorAnswer = Q4_ColorFinish_InteriorSlabColor.CurrentAnswerBackendName
            If Not (Q7_ColorFinish_PaintColor Is Nothing) Then QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
            If Not (Q8_ColorFinish_InteriorPaintColor Is Nothing) Then QV8_ColorFinish_InteriorPaintColorAnswer = Q8_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            If Not (Q9_ColorFinish_InteriorColor Is Nothing) Then QV9_ColorFinish_InteriorColorAnswer = Q9_ColorFinish_InteriorColor.CurrentAnswerBackendName
            If Not (Q13_ColorFinish_InteriorFiberglassSlabPainting Is Nothing) Then QV13_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q13_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName
            If Not (Q14_ColorFinish_Stain Is Nothing) Then QV14_ColorFinish_StainAnswer = Q14_ColorFinish_Stain.CurrentAnswerBackendName
            If Not (Q15_ColorFinish_Stainingmode Is Nothing) Then QV15_ColorFinish_StainingmodeAnswer = Q15_ColorFinish_Stainingmode.CurrentAnswerBackendName
            If Not (Q16_ColorFinish_InteriorStainColor Is Nothing) Then QV16_ColorFinish_InteriorStainColorAnswer = Q16_ColorFinish_InteriorStainColor.CurrentAnswerBackendName
            ' These are one-time copies. If the question's answer changes after construction,
            ' these strings keep the old value until a new WindowInfo is built.
            If Not (Q17_ColorFinish_FactoryStainColor Is Nothing) Then QV17_ColorFinish_FactoryStainColorAnswer = Q17_ColorFinish_FactoryStainColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Fills only the Unit Type fields, which are separate from those set by the other Init
        ''' methods, so running it earlier or later gives the same result.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' With no window there is nothing to look up, and the Unit Type fields keep their
            ' defaults.
            If oWindow Is Nothing Then Exit Sub

            '--- Unit Type Question Group ---
            Group5_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            ' Reads Slab Material and Direct Set Sidelite Options from the window's own Unit Type
            ' group. If that group is absent, both are left to the parent lookup.
            If Not (Group5_UnitType Is Nothing) Then
                Q6_UnitType_SlabMaterial = Group5_UnitType.Questions.Item("Slab Material")
                Q10_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions.Item("Direct Set Sidelite Options")
            End If
            ' Parent fallback for the two Unit Type questions. Each one is searched only if the
            ' local group did not supply it.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Unit Type Question Group ---
                If Q6_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", qgTemp, Q6_UnitType_SlabMaterial)
                ' Uses the same group and question names as the local read, so local and parent
                ' lookups resolve the same question by name.
                If Q10_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qgTemp, Q10_UnitType_DirectSetSideliteOptions)
            End If
            ' Copies each answer's backend name only for questions that resolved; the others keep
            ' their QV string at Nothing.
            If Not (Q6_UnitType_SlabMaterial Is Nothing) Then QV6_UnitType_SlabMaterialAnswer = Q6_UnitType_SlabMaterial.CurrentAnswerBackendName
            If Not (Q10_UnitType_DirectSetSideliteOptions Is Nothing) Then QV10_UnitType_DirectSetSideliteOptionsAnswer = Q10_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Same three-step pattern as the other Init methods (local group, parent fallback, answer
        ''' copy), applied to the single Frame question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            ' A Nothing window leaves the Frame group, the question and its answer all at
            ' defaults.
            If oWindow Is Nothing Then Exit Sub

            '--- Frame Question Group ---
            Group11_Frame = oWindow.QuestionGroups.Item("Frame")
            ' Without a local Frame group, the Interior Frame Material question can still be found
            ' through the parent below.
            If Not (Group11_Frame Is Nothing) Then
                Q12_Frame_InteriorFrameMaterial = Group11_Frame.Questions.Item("Interior Frame Material")
            End If
            ' Checked independently of the local group, so the parent is consulted whenever a
            ' parent exists and the question is still unresolved.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Frame Question Group ---
                If Q12_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", qgTemp, Q12_Frame_InteriorFrameMaterial)
            End If
            ' Interior Frame Material is cached here, after any parent lookup has had its chance
            ' to fill the question.
            If Not (Q12_Frame_InteriorFrameMaterial Is Nothing) Then QV12_Frame_InteriorFrameMaterialAnswer = Q12_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' The window must be stored before the Init calls, because each one reads this field and
        ''' exits when it is Nothing. The three question Init methods fill separate sets of fields,
        ''' so their order among themselves does not change the result.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class


    '--------------------------------------------------------------------------------
    'Structure to hold window-specific info (so we only need to calculate it once).  Basically,
    ' we can use these structures in lieu of querying Paradigm for qty, usercode, price, answer,
    ' etc. everytime we need it.
    '--------------------------------------------------------------------------------
    Private Class WindowInfo_WNAIV257
        ''' <summary>
        ''' The window every lookup reads. The constructor sets it, and each Init method checks it
        ''' for Nothing first.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's SeriesID in InitOtherFields. It stays 0 when the window is
        ''' Nothing.
        ''' </summary>
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Text form of the window's BaseProductType, copied once so callers can compare a string
        ''' without going back to the window.
        ''' </summary>
        Public sBasePType As String
        '----------------------
        'Question Info (for non-option questions)
        '----------------------

        '--- Frame Question Group ---
        Public Group1_Frame As QuestionGroup

        ''' <summary>
        ''' Each Q field holds the resolved Question, and the QV field after it holds that
        ''' question's backend answer name. Both stay Nothing when neither the window nor its parent
        ''' supplies the question.
        ''' </summary>
        Public Q2_Frame_OtherJambExtensionWidth As Question
        Public QV2_Frame_OtherJambExtensionWidthAnswer As String
        Public Q3_Frame_JambWidth As Question
        Public QV3_Frame_JambWidthAnswer As String
        Public Q4_Frame_SillType As Question
        Public QV4_Frame_SillTypeAnswer As String
        Public Q5_Frame_InteriorJambExtensionApplicationMethod As Question
        Public QV5_Frame_InteriorJambExtensionApplicationMethodAnswer As String
        Public Q6_Frame_BaseJambDepth As Question
        Public QV6_Frame_BaseJambDepthAnswer As String
        Public Q7_Frame_TransomFrameMaterial As Question
        Public QV7_Frame_TransomFrameMaterialAnswer As String


        ''' <summary>
        ''' Runs before InitQuestions1 in the constructor. Its fields do not depend on any question
        ''' lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0, iPType at its zero value and sBasePType at
            ' Nothing.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            ' Calls ToString on BaseProductType, so the window's BaseProductType must not be
            ' Nothing when this runs.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        ''' <summary>
        ''' The only question Init method in this class. It resolves all six Frame questions and
        ''' their answers in one pass.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            '--- Frame Question Group ---
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            ' All six Frame questions come from the window's own group when that group exists. Any
            ' that the group lacks stay Nothing and move on to the parent lookup.
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_OtherJambExtensionWidth = Group1_Frame.Questions.Item("Other Jamb Extension Width")
                Q3_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
                Q4_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
                Q5_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions.Item("Interior Jamb Extension Application Method")
                Q6_Frame_BaseJambDepth = Group1_Frame.Questions.Item("Base Jamb Depth")
                Q7_Frame_TransomFrameMaterial = Group1_Frame.Questions.Item("Transom Frame Material")
            End If
            ' Parent fallback for each Frame question still unresolved. The group name passed is
            ' "Frame", matching the local read.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Frame Question Group ---
                If Q2_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qgTemp, Q2_Frame_OtherJambExtensionWidth)
                If Q3_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qgTemp, Q3_Frame_JambWidth)
                If Q4_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", qgTemp, Q4_Frame_SillType)
                If Q5_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", qgTemp, Q5_Frame_InteriorJambExtensionApplicationMethod)
                If Q6_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", qgTemp, Q6_Frame_BaseJambDepth)
                If Q7_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", qgTemp, Q7_Frame_TransomFrameMaterial)
            End If
            ' Runs after the parent fallback so parent-supplied questions are cached too. For
            ' example, if Jamb Width came only from the parent, QV3 still gets its backend answer
            ' name here.
            If Not (Q2_Frame_OtherJambExtensionWidth Is Nothing) Then QV2_Frame_OtherJambExtensionWidthAnswer = Q2_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            If Not (Q3_Frame_JambWidth Is Nothing) Then QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            If Not (Q4_Frame_SillType Is Nothing) Then QV4_Frame_SillTypeAnswer = Q4_Frame_SillType.CurrentAnswerBackendName
            If Not (Q5_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then QV5_Frame_InteriorJambExtensionApplicationMethodAnswer = Q5_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            If Not (Q6_Frame_BaseJambDepth Is Nothing) Then QV6_Frame_BaseJambDepthAnswer = Q6_Frame_BaseJambDepth.CurrentAnswerBackendName
            If Not (Q7_Frame_TransomFrameMaterial Is Nothing) Then QV7_Frame_TransomFrameMaterialAnswer = Q7_Frame_TransomFrameMaterial.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Stores the window first so InitOtherFields and InitQuestions1 see it. Each then returns
        ''' early if it is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    '--------------------------------------------------------------------------------
    'Structure to hold window-specific info (so we only need to calculate it once).  Basically,
    ' we can use these structures in lieu of querying Paradigm for qty, usercode, price, answer,
    ' etc. everytime we need it.
    '--------------------------------------------------------------------------------
    Private Class WindowInfo_WNAIV29
        ''' <summary>
        ''' Set by the constructor before any Init method runs. Every Init method exits early when
        ''' it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Copied from the window's ProductType in InitOtherFields, and left at zero if the window
        ''' is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = 0
        Public sBasePType As String
        Public CFNotSet_HasOutswingMainWindow As Boolean = True    'set to true if we have not set the CF over Outswing Main Window.
        Public CF_HasOutswingMainWindow As Boolean        'this is the CF over the root window (or the composite main window)

        '----------------------
        'Question Info (for non-option questions)
        '----------------------

        '--- Color / Finish Question Group ---
        Public Group1_ColorFinish As QuestionGroup

        ''' <summary>
        ''' The eight Color / Finish questions, each followed by its cached answer string. Numbers
        ''' run in one sequence across the class, so the gaps at 1, 10 and 12 are the group fields,
        ''' not skipped questions.
        ''' </summary>
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_FrameOptionsColor As Question
        Public QV3_ColorFinish_FrameOptionsColorAnswer As String
        Public Q4_ColorFinish_PaintColor As Question
        Public QV4_ColorFinish_PaintColorAnswer As String
        Public Q5_ColorFinish_InteriorPaintColor As Question
        Public QV5_ColorFinish_InteriorPaintColorAnswer As String
        Public Q6_ColorFinish_InteriorColor As Question
        Public QV6_ColorFinish_InteriorColorAnswer As String
        Public Q7_ColorFinish_InteriorFramePaintColors As Question
        Public QV7_ColorFinish_InteriorFramePaintColorsAnswer As String
        Public Q8_ColorFinish_ExteriorPaintColor As Question
        Public QV8_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q9_ColorFinish_ExteriorColor As Question
        Public QV9_ColorFinish_ExteriorColorAnswer As String

        '--- Frame Question Group ---
        Public Group10_Frame As QuestionGroup

        ''' <summary>
        ''' The only question read from the Frame group in this class.
        ''' </summary>
        Public Q11_Frame_InteriorFrameMaterial As Question
        Public QV11_Frame_InteriorFrameMaterialAnswer As String

        '--- Base Color Question Group ---
        Public Group12_BaseColor As QuestionGroup

        ''' <summary>
        ''' Two questions from the Base Color group. The first shares its name with the group
        ''' itself.
        ''' </summary>
        Public Q13_BaseColor_BaseColor As Question
        Public QV13_BaseColor_BaseColorAnswer As String
        Public Q14_BaseColor_InteriorAluminumBaseColor As Question
        Public QV14_BaseColor_InteriorAluminumBaseColorAnswer As String


        ''' <summary>
        ''' Same copies as in the other classes: series ID, product type and base product type text,
        ''' all taken from oWindow.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        ''' <summary>
        ''' Resolves the eight Color / Finish questions: first locally, then on the parent, then
        ''' copies their answers.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            '--- Color / Finish Question Group ---
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            ' Every Item read here is on the Color / Finish group. A question the group lacks
            ' stays Nothing for the parent lookup below.
            If Not (Group1_ColorFinish Is Nothing) Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions.Item("Paint")
                Q3_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
                Q4_ColorFinish_PaintColor = Group1_ColorFinish.Questions.Item("Paint Color")
                Q5_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions.Item("Interior Paint Color")
                Q6_ColorFinish_InteriorColor = Group1_ColorFinish.Questions.Item("Interior Color")
                Q7_ColorFinish_InteriorFramePaintColors = Group1_ColorFinish.Questions.Item("Interior Frame Paint Colors")
                Q8_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions.Item("Exterior Paint Color")
                Q9_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions.Item("Exterior Color")
            End If
            ' Searches the parent only for questions the local group did not supply, keeping the
            ' window's own question whenever it has one.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Color / Finish Question Group ---
                If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qgTemp, Q2_ColorFinish_Paint)
                If Q3_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", qgTemp, Q3_ColorFinish_FrameOptionsColor)
                If Q4_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qgTemp, Q4_ColorFinish_PaintColor)
                If Q5_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", qgTemp, Q5_ColorFinish_InteriorPaintColor)
                If Q6_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", qgTemp, Q6_ColorFinish_InteriorColor)
                If Q7_ColorFinish_InteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", qgTemp, Q7_ColorFinish_InteriorFramePaintColors)
                If Q8_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", qgTemp, Q8_ColorFinish_ExteriorPaintColor)
                If Q9_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qgTemp, Q9_ColorFinish_ExteriorColor)
            End If
            ' Each answer is copied only when its question resolved. Unresolved questions leave
            ' their QV string at Nothing.
            If Not (Q2_ColorFinish_Paint Is Nothing) Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            If Not (Q3_ColorFinish_FrameOptionsColor Is Nothing) Then QV3_ColorFinish_FrameOptionsColorAnswer = Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            If Not (Q4_ColorFinish_PaintColor Is Nothing) Then QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName
            If Not (Q5_ColorFinish_InteriorPaintColor Is Nothing) Then QV5_ColorFinish_InteriorPaintColorAnswer = Q5_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            If Not (Q6_ColorFinish_InteriorColor Is Nothing) Then QV6_ColorFinish_InteriorColorAnswer = Q6_ColorFinish_InteriorColor.CurrentAnswerBackendName
            If Not (Q7_ColorFinish_InteriorFramePaintColors Is Nothing) Then QV7_ColorFinish_InteriorFramePaintColorsAnswer = Q7_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName
            If Not (Q8_ColorFinish_ExteriorPaintColor Is Nothing) Then QV8_ColorFinish_ExteriorPaintColorAnswer = Q8_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            If Not (Q9_ColorFinish_ExteriorColor Is Nothing) Then QV9_ColorFinish_ExteriorColorAnswer = Q9_ColorFinish_ExteriorColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Handles the Frame group on its own, separate from the Color / Finish fields, so the
        ''' order of the constructor calls does not affect it.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            '--- Frame Question Group ---
            Group10_Frame = oWindow.QuestionGroups.Item("Frame")
            ' With no local Frame group, Interior Frame Material is left to the parent lookup.
            If Not (Group10_Frame Is Nothing) Then
                Q11_Frame_InteriorFrameMaterial = Group10_Frame.Questions.Item("Interior Frame Material")
            End If
            ' Parent fallback, taken only when a parent exists and the question is still
            ' unresolved.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Frame Question Group ---
                If Q11_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", qgTemp, Q11_Frame_InteriorFrameMaterial)
            End If
            ' Cached after the fallback so a parent-supplied Interior Frame Material also has its
            ' answer stored.
            If Not (Q11_Frame_InteriorFrameMaterial Is Nothing) Then QV11_Frame_InteriorFrameMaterialAnswer = Q11_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the Base Color group's two questions using the same local-then-parent pattern.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            '--- Base Color Question Group ---
            Group12_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Not (Group12_BaseColor Is Nothing) Then
                ' The Item call is on the group's Questions collection, so this reads the Base
                ' Color question inside the Base Color group, not the group itself.
                Q13_BaseColor_BaseColor = Group12_BaseColor.Questions.Item("Base Color")
                Q14_BaseColor_InteriorAluminumBaseColor = Group12_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If
            ' Both Base Color questions fall back to the parent independently, so one can come
            ' from the window and the other from the parent.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Base Color Question Group ---
                If Q13_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qgTemp, Q13_BaseColor_BaseColor)
                If Q14_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", qgTemp, Q14_BaseColor_InteriorAluminumBaseColor)
            End If
            ' Caches the two Base Color answers once the lookups have settled.
            If Not (Q13_BaseColor_BaseColor Is Nothing) Then QV13_BaseColor_BaseColorAnswer = Q13_BaseColor_BaseColor.CurrentAnswerBackendName
            If Not (Q14_BaseColor_InteriorAluminumBaseColor Is Nothing) Then QV14_BaseColor_InteriorAluminumBaseColorAnswer = Q14_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Stores the window before the four Init calls. They fill disjoint fields, so only the
        ''' early-exit check depends on this assignment coming first.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    '--------------------------------------------------------------------------------
    'Structure to hold window-specific info (so we only need to calculate it once).  Basically,
    ' we can use these structures in lieu of querying Paradigm for qty, usercode, price, answer,
    ' etc. everytime we need it.
    '--------------------------------------------------------------------------------
    Private Class WindowInfo_WNAIV898
        ''' <summary>
        ''' The window whose questions this class caches. It is Nothing-checked at the start of each
        ''' Init method.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' This class keeps the base product type text but has no iPType field, and InitOtherFields
        ''' below does not read ProductType.
        ''' </summary>
        Public sBasePType As String
        Public CFNotSet_AcI805Cfr As Boolean = True    'set to true if we have not set the CF over AcI805Cfr window.
        Public CF_AcI805Cfr As Boolean

        '----------------------
        'Question Info (for non-option questions)
        '----------------------

        '--- Base Color Question Group ---
        Public Group1_BaseColor As QuestionGroup

        ''' <summary>
        ''' The two Base Color questions and their answers. The numbering continues into the Color /
        ''' Finish fields, with 1 and 4 used by the group fields.
        ''' </summary>
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_InteriorAluminumBaseColor As Question
        Public QV3_BaseColor_InteriorAluminumBaseColorAnswer As String

        '--- Color / Finish Question Group ---
        Public Group4_ColorFinish As QuestionGroup

        ''' <summary>
        ''' The three Color / Finish questions cached by this class, set by InitQuestions2.
        ''' </summary>
        Public Q5_ColorFinish_Paint As Question
        Public QV5_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_InteriorColor As Question
        Public QV6_ColorFinish_InteriorColorAnswer As String
        Public Q7_ColorFinish_PaintColor As Question
        Public QV7_ColorFinish_PaintColorAnswer As String


        ''' <summary>
        ''' Copies only the series ID and the base product type text. ProductType is not read here.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0 and sBasePType at Nothing.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        ''' <summary>
        ''' Resolves Base Color first. It is independent of InitQuestions2, which fills only the
        ''' Color / Finish fields.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            '--- Base Color Question Group ---
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            ' Reads both Base Color questions from the local group when it exists. Otherwise both
            ' are left to the parent search.
            If Not (Group1_BaseColor Is Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
                Q3_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If
            ' Parent fallback for any Base Color question the window itself did not provide.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Base Color Question Group ---
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qgTemp, Q2_BaseColor_BaseColor)
                If Q3_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", qgTemp, Q3_BaseColor_InteriorAluminumBaseColor)
            End If
            ' Answers are copied after the fallback, so a question taken from the parent has its
            ' answer cached too.
            If Not (Q2_BaseColor_BaseColor Is Nothing) Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Not (Q3_BaseColor_InteriorAluminumBaseColor Is Nothing) Then QV3_BaseColor_InteriorAluminumBaseColorAnswer = Q3_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves Paint, Interior Color and Paint Color with the same local-then-parent order.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            '--- Color / Finish Question Group ---
            Group4_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            ' A missing local Color / Finish group leaves all three questions at Nothing until the
            ' parent lookup.
            If Not (Group4_ColorFinish Is Nothing) Then
                Q5_ColorFinish_Paint = Group4_ColorFinish.Questions.Item("Paint")
                Q6_ColorFinish_InteriorColor = Group4_ColorFinish.Questions.Item("Interior Color")
                Q7_ColorFinish_PaintColor = Group4_ColorFinish.Questions.Item("Paint Color")
            End If
            ' Each of the three questions is searched on the parent only if it is still Nothing.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim qgTemp As QuestionGroup = Nothing

                '--- Color / Finish Question Group ---
                If Q5_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qgTemp, Q5_ColorFinish_Paint)
                If Q6_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", qgTemp, Q6_ColorFinish_InteriorColor)
                If Q7_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qgTemp, Q7_ColorFinish_PaintColor)
            End If
            ' One-time copies of the backend answer names. They do not follow later answer changes
            ' on the window.
            If Not (Q5_ColorFinish_Paint Is Nothing) Then QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
            If Not (Q6_ColorFinish_InteriorColor Is Nothing) Then QV6_ColorFinish_InteriorColorAnswer = Q6_ColorFinish_InteriorColor.CurrentAnswerBackendName
            If Not (Q7_ColorFinish_PaintColor Is Nothing) Then QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Assigns the window before InitOtherFields and the two question Init methods, which all
        ''' return early when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

End Class
