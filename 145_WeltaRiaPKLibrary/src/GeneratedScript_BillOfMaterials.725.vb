' Builds per-window snapshot classes for the bill-of-materials script. Each nested class takes an
' AWindow in its constructor and copies out the values it needs: product type, base product type,
' series ID, named question answers and named dimension values. A question is looked up in two
' stages. The window's own QuestionGroups are searched by group and question name first; only if
' that finds nothing and the window has a parent is ParentWindow.FindQuestion tried with the same
' names. Answers are stored as CurrentAnswerBackendName at construction time, so later edits to
' the window do not update them.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV641
        ''' <summary>
        ''' Starts at 0, and that value remains whenever the window is Nothing, so code reading it
        ''' cannot tell "no window" apart from a product type whose value is 0.
        ''' </summary>
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' These three flags start True, and the constructor below leaves them at that initial
        ''' value; any code that tests them will see True until something else assigns them.
        ''' </summary>
        Public CFNotSet_AcI834CXO As Boolean = True
        Public CFNotSet_AcI834CXX As Boolean = True
        Public CFNotSet_AcI834COX As Boolean = True
        ''' <summary>
        ''' Resolves the "Operating Panel (Exterior View)" question and caches its answer. The order
        ''' is fixed: local group lookup, then parent fallback, then answer read. The answer is read
        ''' last so it comes from whichever source supplied the question.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            ' Guard that lets a Nothing window produce an object whose question and answer fields
            ' all stay Nothing instead of throwing.
            If oWindow Is Nothing Then Exit Sub
            ' The colon joins two statements on one line. The group is assigned unconditionally,
            ' but the question is only looked up inside it when the group exists. A missing group
            ' therefore leaves the question Nothing and sends it to the parent fallback below.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type") : If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            ' The parent is searched only when the window has one. A top-level window whose own
            ' groups lack the question ends with the question and its answer both Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                ' The fallback runs only when the local lookup found nothing, so a question
                ' defined on the window itself always wins over one on its parent. The result is
                ' written straight into the question field.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", defaultGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            ' Copies the backend answer name once. The string is a snapshot taken at construction,
            ' and it stays Nothing when neither the window nor its parent supplied the question.
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Assigns oWindow before anything else, because every init method reads it.
        ''' InitOtherFields runs before the question lookups, matching the order used by the other
        ''' classes.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of two colour questions, "Paint Bellevue Mobile Sash Exterior" under "Color /
    ''' Finish" and "Exterior Aluminum Base Color" under "Base Color". It holds no product type or
    ''' series data.
    ''' </summary>
    Private Class WindowInfo_WNAIV906
        Public oWindow As AWindow
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_PaintBellevueMobileSashExterior As Question, QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question, QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ''' <summary>
        ''' Same two-stage lookup as the other classes: the window's "Color / Finish" group first,
        ''' then the parent when the question is still missing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish") : If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_PaintBellevueMobileSashExterior = Group1_ColorFinish.Questions.Item("Paint Bellevue Mobile Sash Exterior")
            End If
            ' With no parent window, a question absent from the window's own groups simply stays
            ' Nothing; no error is raised.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q2_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", defaultGroup, Q2_ColorFinish_PaintBellevueMobileSashExterior)
            End If
            If Q2_ColorFinish_PaintBellevueMobileSashExterior IsNot Nothing Then QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q2_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Handles the "Base Color" group independently of InitQuestions1. A missing colour/finish
        ''' group does not stop the base colour lookup.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_BaseColor = oWindow.QuestionGroups.Item("Base Color") : If Group3_BaseColor IsNot Nothing Then
                Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions.Item("Exterior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", defaultGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
            End If
            If Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Runs the two question groups in a fixed order. Neither depends on the other's result, so
        ''' the order only matters if lookups have side effects on the window.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the window's product type together with the operating-panel question and the two
    ''' screen questions, "Screen Side" and "Screen Option".
    ''' </summary>
    Private Class WindowInfo_WNAIV834
        Public oWindow As AWindow
        ''' <summary>
        ''' Defaults to 0 and keeps that value when the window is Nothing, because InitOtherFields
        ''' exits before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = 0
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question, QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group3_Screen As QuestionGroup
        Public Q4_Screen_ScreenSide As Question, QV4_Screen_ScreenSideAnswer As String, Q5_Screen_ScreenOption As Question, QV5_Screen_ScreenOptionAnswer As String
        ''' <summary>
        ''' Reads ProductType once. Later changes to the window's product type are not reflected in
        ''' iPType.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type") : If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", defaultGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Looks up both screen questions from the one "Screen" group, then falls back to the
        ''' parent for each one separately. One question can therefore come from the window and the
        ''' other from its parent.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Screen = oWindow.QuestionGroups.Item("Screen") : If Group3_Screen IsNot Nothing Then
                Q4_Screen_ScreenSide = Group3_Screen.Questions.Item("Screen Side")
                Q5_Screen_ScreenOption = Group3_Screen.Questions.Item("Screen Option")
            End If
            ' A single defaultGroup local is declared here and passed to both FindQuestion calls
            ' below.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q4_Screen_ScreenSide Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", defaultGroup, Q4_Screen_ScreenSide)
                ' Checked independently of the Screen Side result, so a found Screen Side does not
                ' skip the parent search for Screen Option.
                If Q5_Screen_ScreenOption Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", defaultGroup, Q5_Screen_ScreenOption)
            End If
            ' Each answer is copied only if its own question was found; a missing Screen Side
            ' leaves its answer Nothing without affecting Screen Option.
            If Q4_Screen_ScreenSide IsNot Nothing Then QV4_Screen_ScreenSideAnswer = Q4_Screen_ScreenSide.CurrentAnswerBackendName
            If Q5_Screen_ScreenOption IsNot Nothing Then QV5_Screen_ScreenOptionAnswer = Q5_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The fixed order is scalar fields first, then unit-type questions, then screen questions.
        ''' Each step re-checks oWindow, so a Nothing window leaves every field at its default.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Like WindowInfo_WNAIV834 but captures BaseProductType instead of ProductType, plus the
    ''' operating-panel question only.
    ''' </summary>
    Private Class WindowInfo_WNAIV880
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window is Nothing; otherwise holds the window's BaseProductType as read
        ''' at construction.
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question, QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Reads BaseProductType rather than ProductType. Code that needs both must use a class
            ' that captures both, such as WindowInfo_WNAIV829.
            Me.iBasePType = oWindow.BaseProductType
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type") : If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", defaultGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Minimal snapshot holding only the window and its product type, with no question or dimension
    ''' lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV765
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Only InitOtherFields runs, so the object costs one property read of ProductType and
        ''' nothing else.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the window's series ID and two questions: "Slider Panel Sets" under "Unit Type" and
    ''' "Complete Door" under "Frame".
    ''' </summary>
    Private Class WindowInfo_WNAIV903
        Public oWindow As AWindow
        ''' <summary>
        ''' An Integer with no initialiser, so it is 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SliderPanelSets As Question, QV2_UnitType_SliderPanelSetsAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_CompleteDoor As Question, QV4_Frame_CompleteDoorAnswer As String
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Resolves "Slider Panel Sets" with the usual order: local group, parent fallback, then
        ''' the answer copy.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type") : If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SliderPanelSets = Group1_UnitType.Questions.Item("Slider Panel Sets")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q2_UnitType_SliderPanelSets Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", defaultGroup, Q2_UnitType_SliderPanelSets)
            End If
            If Q2_UnitType_SliderPanelSets IsNot Nothing Then QV2_UnitType_SliderPanelSetsAnswer = Q2_UnitType_SliderPanelSets.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The "Frame" group is resolved on its own. A missing "Unit Type" group earlier has no
        ''' effect on finding "Complete Door".
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Frame = oWindow.QuestionGroups.Item("Frame") : If Group3_Frame IsNot Nothing Then
                Q4_Frame_CompleteDoor = Group3_Frame.Questions.Item("Complete Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q4_Frame_CompleteDoor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", defaultGroup, Q4_Frame_CompleteDoor)
            End If
            If Q4_Frame_CompleteDoor IsNot Nothing Then QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Series ID is read before any question lookup; the two question groups follow in
        ''' declaration order.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' The largest snapshot here. It holds series and both product types, six question groups and
    ''' two dimensions. The numeric prefixes on its fields form one running index across the whole
    ''' class rather than positions within a group, so Q19 sits in "Unit Type" and D5/D6 fall
    ''' between the group numbers.
    ''' </summary>
    Private Class WindowInfo_WNAIV829
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0, iBasePType As ProductTypes = 0
        ''' <summary>
        ''' Each CF value is paired with a CFNotSet flag that starts True. The flag and value are
        ''' separate fields, so code cannot rely on CF being False to mean "not computed". The
        ''' constructor assigns neither.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True, CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True, CF_DoesAssemblyNameContainInteriorRow As Boolean
        ''' <summary>
        ''' Same flag-and-value pairing as the two lines above, initialised the same way and
        ''' likewise untouched by the constructor.
        ''' </summary>
        Public CFNotSet_AcI821Cfx As Boolean = True, CF_AcI821Cfx As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question, QV2_UnitType_ProductBrandingAnswer As String
        Public Q19_UnitType_OperatingPanelExteriorView As Question, QV19_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group3_Garden As QuestionGroup
        Public Q4_Garden_DoorModel As Question, QV4_Garden_DoorModelAnswer As String
        Public Group7_BaseColor As QuestionGroup
        Public Q8_BaseColor_ExteriorAluminumBaseColor As Question, QV8_BaseColor_ExteriorAluminumBaseColorAnswer As String, Q9_BaseColor_InteriorAluminumBaseColor As Question, QV9_BaseColor_InteriorAluminumBaseColorAnswer As String, Q14_BaseColor_BaseColor As Question, QV14_BaseColor_BaseColorAnswer As String
        Public Group10_Glass As QuestionGroup
        Public Q11_Glass_GlazingMethod As Question, QV11_Glass_GlazingMethodAnswer As String, Q12_Glass_ExteriorPanelGlassType As Question, QV12_Glass_ExteriorPanelGlassTypeAnswer As String, Q13_Glass_InteriorPanelGlassType As Question, QV13_Glass_InteriorPanelGlassTypeAnswer As String, Q15_Glass_GlassType As Question, QV15_Glass_GlassTypeAnswer As String
        Public Group16_Screen As QuestionGroup
        Public Q17_Screen_ScreenSide As Question, QV17_Screen_ScreenSideAnswer As String, Q18_Screen_ScreenOption As Question, QV18_Screen_ScreenOptionAnswer As String
        Public Group20_Hardware As QuestionGroup
        Public Q21_Hardware_LockType As Question, QV21_Hardware_LockTypeAnswer As String
        ''' <summary>
        ''' -1 marks a dimension that was not found, since the value is only overwritten when
        ''' FindDimension returns a Dimension. For example, a window without "Call Width" keeps
        ''' DV5_CallWidthValue at -1.
        ''' </summary>
        Public D5_CallWidthFree As Dimension, DV5_CallWidthValue As Single = -1
        Public D6_CallHeightFree As Dimension, DV6_CallHeightValue As Single = -1
        ''' <summary>
        ''' Reads series ID, product type and base product type in one pass. All three keep their
        ''' defaults (0) when the window is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
            Me.iPType = oWindow.ProductType
            Me.iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Fetches two "Unit Type" questions from the same group lookup. Each one falls back to the
        ''' parent independently, and each answer is copied only when its own question resolved.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type") : If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions.Item("Product Branding")
                Q19_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", defaultGroup, Q2_UnitType_ProductBranding)
                ' Checked separately from Product Branding, so a locally found branding question
                ' never suppresses the parent search for the operating panel.
                If Q19_UnitType_OperatingPanelExteriorView Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", defaultGroup, Q19_UnitType_OperatingPanelExteriorView)
            End If
            If Q2_UnitType_ProductBranding IsNot Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            If Q19_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV19_UnitType_OperatingPanelExteriorViewAnswer = Q19_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' "Door Model" is looked up in the "Garden" group, the same names WindowInfo_WNAIV863
            ' uses.
            Group3_Garden = oWindow.QuestionGroups.Item("Garden") : If Group3_Garden IsNot Nothing Then
                Q4_Garden_DoorModel = Group3_Garden.Questions.Item("Door Model")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q4_Garden_DoorModel Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", defaultGroup, Q4_Garden_DoorModel)
            End If
            If Q4_Garden_DoorModel IsNot Nothing Then QV4_Garden_DoorModelAnswer = Q4_Garden_DoorModel.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Resolves three base colour questions. One of them has the same name as its group, "Base
        ''' Color", so both arguments to FindQuestion are identical there.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            Group7_BaseColor = oWindow.QuestionGroups.Item("Base Color") : If Group7_BaseColor IsNot Nothing Then
                Q8_BaseColor_ExteriorAluminumBaseColor = Group7_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q9_BaseColor_InteriorAluminumBaseColor = Group7_BaseColor.Questions.Item("Interior Aluminum Base Color")
                ' Looks up a question named "Base Color" inside the "Base Color" group; the
                ' matching group and question names are intentional lookup keys.
                Q14_BaseColor_BaseColor = Group7_BaseColor.Questions.Item("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q8_BaseColor_ExteriorAluminumBaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", defaultGroup, Q8_BaseColor_ExteriorAluminumBaseColor)
                If Q9_BaseColor_InteriorAluminumBaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", defaultGroup, Q9_BaseColor_InteriorAluminumBaseColor)
                ' The parent fallback for the "Base Color" question passes the same text as both
                ' group and question name, mirroring the local lookup above.
                If Q14_BaseColor_BaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", defaultGroup, Q14_BaseColor_BaseColor)
            End If
            If Q8_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then QV8_BaseColor_ExteriorAluminumBaseColorAnswer = Q8_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q9_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then QV9_BaseColor_InteriorAluminumBaseColorAnswer = Q9_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q14_BaseColor_BaseColor IsNot Nothing Then QV14_BaseColor_BaseColorAnswer = Q14_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Resolves four glass questions from one "Glass" group. Each gets its own parent fallback
        ''' and answer copy, so any subset may end up Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub
            Group10_Glass = oWindow.QuestionGroups.Item("Glass") : If Group10_Glass IsNot Nothing Then
                Q11_Glass_GlazingMethod = Group10_Glass.Questions.Item("Glazing Method")
                Q12_Glass_ExteriorPanelGlassType = Group10_Glass.Questions.Item("Exterior Panel Glass Type")
                Q13_Glass_InteriorPanelGlassType = Group10_Glass.Questions.Item("Interior Panel Glass Type")
                ' Q15 is numbered after the base colour questions even though it lives in the
                ' glass group, because the index runs across the whole class.
                Q15_Glass_GlassType = Group10_Glass.Questions.Item("Glass Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q11_Glass_GlazingMethod Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", defaultGroup, Q11_Glass_GlazingMethod)
                If Q12_Glass_ExteriorPanelGlassType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", defaultGroup, Q12_Glass_ExteriorPanelGlassType)
                If Q13_Glass_InteriorPanelGlassType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", defaultGroup, Q13_Glass_InteriorPanelGlassType)
                If Q15_Glass_GlassType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", defaultGroup, Q15_Glass_GlassType)
            End If
            If Q11_Glass_GlazingMethod IsNot Nothing Then QV11_Glass_GlazingMethodAnswer = Q11_Glass_GlazingMethod.CurrentAnswerBackendName
            If Q12_Glass_ExteriorPanelGlassType IsNot Nothing Then QV12_Glass_ExteriorPanelGlassTypeAnswer = Q12_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            If Q13_Glass_InteriorPanelGlassType IsNot Nothing Then QV13_Glass_InteriorPanelGlassTypeAnswer = Q13_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            If Q15_Glass_GlassType IsNot Nothing Then QV15_Glass_GlassTypeAnswer = Q15_Glass_GlassType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Same screen pair as WindowInfo_WNAIV834, stored under this class's own numbering, Q17
        ''' and Q18.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions5()
            If oWindow Is Nothing Then Exit Sub
            Group16_Screen = oWindow.QuestionGroups.Item("Screen") : If Group16_Screen IsNot Nothing Then
                Q17_Screen_ScreenSide = Group16_Screen.Questions.Item("Screen Side")
                Q18_Screen_ScreenOption = Group16_Screen.Questions.Item("Screen Option")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q17_Screen_ScreenSide Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", defaultGroup, Q17_Screen_ScreenSide)
                If Q18_Screen_ScreenOption Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", defaultGroup, Q18_Screen_ScreenOption)
            End If
            If Q17_Screen_ScreenSide IsNot Nothing Then QV17_Screen_ScreenSideAnswer = Q17_Screen_ScreenSide.CurrentAnswerBackendName
            If Q18_Screen_ScreenOption IsNot Nothing Then QV18_Screen_ScreenOptionAnswer = Q18_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Resolves the single "Lock Type" question under "Hardware" with the same
        ''' local-then-parent rule.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions6()
            If oWindow Is Nothing Then Exit Sub
            Group20_Hardware = oWindow.QuestionGroups.Item("Hardware") : If Group20_Hardware IsNot Nothing Then
                Q21_Hardware_LockType = Group20_Hardware.Questions.Item("Lock Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q21_Hardware_LockType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", defaultGroup, Q21_Hardware_LockType)
            End If
            If Q21_Hardware_LockType IsNot Nothing Then QV21_Hardware_LockTypeAnswer = Q21_Hardware_LockType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Looks up dimensions on the window itself only; unlike questions, there is no parent
        ''' fallback for dimensions.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub
            ' FindDimension fills D5_CallWidthFree. The value is copied only when a Dimension came
            ' back, so a missing "Call Width" leaves -1.
            oWindow.FindDimension("Call Width", Me.D5_CallWidthFree) : If D5_CallWidthFree IsNot Nothing Then Me.DV5_CallWidthValue = D5_CallWidthFree.Value
            ' Same pattern for "Call Height". A window that has width but no height ends with DV5
            ' set to the real width and DV6 still -1.
            oWindow.FindDimension("Call Height", Me.D6_CallHeightFree) : If D6_CallHeightFree IsNot Nothing Then Me.DV6_CallHeightValue = D6_CallHeightFree.Value
        End Sub
        ''' <summary>
        ''' Scalar fields come first, then the six question groups in index order, then dimensions.
        ''' Every step checks oWindow itself, so a Nothing window yields defaults throughout rather
        ''' than an exception.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
            Me.InitQuestions4()
            Me.InitQuestions5()
            Me.InitQuestions6()
            ' Dimensions are read last. They do not depend on any question field, so moving this
            ' call would not change the captured values.
            Me.InitDimensions()
        End Sub
    End Class

    Private Partial Class WindowInfo_WNAIV863
        ''' <summary>
        ''' Captures the unit type, the garden door model and five exterior-row panel questions.
        ''' Only the first two groups are resolved by the methods below; the five panel questions
        ''' and their answers keep their initial Nothing values.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question, QV2_UnitType_UnitTypeAnswer As String
        Public Group3_Garden As QuestionGroup
        Public Q4_Garden_DoorModel As Question, QV4_Garden_DoorModelAnswer As String
        Public Group5_RequiredPanels As QuestionGroup
        ''' <summary>
        ''' The five panel question fields start as Nothing, and neither init method below assigns
        ''' them.
        ''' </summary>
        Public Q6_RequiredPanels_LeftPanelExteriorRow As Question, QV6_RequiredPanels_LeftPanelExteriorRowAnswer As String, Q7_RequiredPanels_CenterLeftPanelExteriorRow As Question, QV7_RequiredPanels_CenterLeftPanelExteriorRowAnswer As String, Q8_RequiredPanels_CenterRightPanelExteriorRow As Question, QV8_RequiredPanels_CenterRightPanelExteriorRowAnswer As String, Q9_RequiredPanels_RightPanelExteriorRow As Question, QV9_RequiredPanels_RightPanelExteriorRowAnswer As String, Q10_RequiredPanels_CenterPanelExteriorRow As Question, QV10_RequiredPanels_CenterPanelExteriorRowAnswer As String
        ''' <summary>
        ''' Resolves the "Unit Type" question inside the "Unit Type" group, falling back to the
        ''' parent only when the local group lacks it.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type") : If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", defaultGroup, Q2_UnitType_UnitType)
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Same "Garden" / "Door Model" lookup as in WindowInfo_WNAIV829, with the parent consulted
        ''' only when the window's own group does not supply the question.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Garden = oWindow.QuestionGroups.Item("Garden") : If Group3_Garden IsNot Nothing Then
                Q4_Garden_DoorModel = Group3_Garden.Questions.Item("Door Model")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim defaultGroup As QuestionGroup = Nothing
                If Q4_Garden_DoorModel Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", defaultGroup, Q4_Garden_DoorModel)
            End If
            ' The answer stays Nothing when neither the window nor its parent has the question, so
            ' callers must handle a Nothing door model.
            If Q4_Garden_DoorModel IsNot Nothing Then QV4_Garden_DoorModelAnswer = Q4_Garden_DoorModel.CurrentAnswerBackendName
        End Sub
    End Class

End Class
