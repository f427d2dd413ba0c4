' Captures, for several kinds of window, a fixed snapshot of selected configuration questions and
' their current answers so that other code can read them as plain fields. Each nested class takes
' an AWindow in its constructor, stores it, in some classes copies the series ID or base product
' type, and then runs one initializer per question group. Every initializer looks up the group and
' question by name on the window itself. Only if that fails and a parent window exists does it ask
' the parent to find the question. Answers are copied once at construction, so later changes to a
' question do not show up in these fields.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataLayer.ProductCatalog
Imports ZALDETIA.BusinessLayer

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Generated Code "
    Partial Private Class WindowInfo_WNPC372

        ''' <summary>
        ''' Resolves the Frame group and its brickmould or nail fin question, then caches the chosen
        ''' answer's backend name. With no window the method does nothing, and the group, question
        ''' and answer fields keep their default Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            ' A Nothing group skips the local question lookup instead of dereferencing it. The
            ' question then stays Nothing and the parent fallback below can still supply it.
            If Not Group1_Frame Is Nothing Then Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions.Item("Brickmould or Nail Fin")
            ' The fallback runs only for windows that have a parent. On a window without one, a
            ' question that was not found locally simply stays Nothing.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' FindQuestion is handed this throwaway local for the group. Nothing reads it
                ' afterwards, so only what the call leaves in the question argument matters.
                Dim oGroup As QuestionGroup = Nothing
                ' The Is Nothing test keeps a question found on this window from being replaced by
                ' the parent's, so a local match takes precedence. The question field itself is
                ' passed in, so whatever FindQuestion writes to that argument ends up in the
                ' field.
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oGroup, Q2_Frame_BrickmouldorNailFin)
            End If
            ' The backend name is read once, here. If neither the window nor its parent supplied
            ' the question, the answer field keeps Nothing, and readers of it must allow for that.
            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Follows the same resolve, fall back, then cache sequence for the frame options color
        ''' question in the Color / Finish group.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            Group3_ColorFinish = Me.oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group3_ColorFinish Is Nothing Then Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' The group and question names passed to the parent must match the ones used in
                ' the local lookup above. Otherwise the two lookups could resolve different
                ' questions.
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q4_ColorFinish_FrameOptionsColor)
            End If
            If Not Q4_ColorFinish_FrameOptionsColor Is Nothing Then QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The group and its question are both named Base Color, so that one string appears as both
        ''' arguments to the local lookup and to FindQuestion.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Return
            Group5_BaseColor = Me.oWindow.QuestionGroups.Item("Base Color")
            If Not Group5_BaseColor Is Nothing Then Q6_BaseColor_BaseColor = Group5_BaseColor.Questions.Item("Base Color")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q6_BaseColor_BaseColor)
            End If
            ' The cached value is the answer's backend name as it stands at construction. Later
            ' re-answering the question does not update this field.
            If Not Q6_BaseColor_BaseColor Is Nothing Then QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' oWindow is assigned before any initializer runs, because each one returns immediately
        ''' while it is Nothing. Moving the assignment below them would leave every question field
        ''' empty. The three question initializers write separate fields, so their relative order
        ''' does not change the result.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Resolves the same three frame and color questions as the WNPC372 class above, and also keeps
    ''' the window's base product type as text.
    ''' </summary>
    Private Class WindowInfo_WNPC373
        ''' <summary>
        ''' Assigned only in the constructor. A Nothing window is accepted and turns every
        ''' initializer into a no-op.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' The window's base product type, converted with ToString. It stays Nothing when the
        ''' constructor receives no window.
        ''' </summary>
        Public sBasePType As String

        ''' <summary>
        ''' Each question is stored as three fields: its group, the question object, and the
        ''' answer's backend name captured at construction. The group field is filled even when the
        ''' question inside it is not found.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String

        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Reads the base product type directly from the window. It does not depend on any question
        ''' field, so running it before the question initializers is not required for correctness.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub

        ''' <summary>
        ''' This repeats the frame lookup from the WNPC372 class field for field, so a name change
        ''' to that question has to be made in both classes.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions.Item("Brickmould or Nail Fin")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oGroup, Q2_Frame_BrickmouldorNailFin)
            End If
            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            ' Group and question names must match the names the window uses. A mismatch is not
            ' reported; it only leaves the question unresolved and its answer Nothing.
            Group3_ColorFinish = Me.oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group3_ColorFinish Is Nothing Then Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions.Item("Frame Options Color")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q4_ColorFinish_FrameOptionsColor)
            End If
            If Not Q4_ColorFinish_FrameOptionsColor Is Nothing Then QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The Base Color lookup can reach the parent even when this window has the group but not
        ''' the question, because the fallback depends only on the question being Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Return
            Group5_BaseColor = Me.oWindow.QuestionGroups.Item("Base Color")
            If Not Group5_BaseColor Is Nothing Then Q6_BaseColor_BaseColor = Group5_BaseColor.Questions.Item("Base Color")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q6_BaseColor_BaseColor)
            End If
            If Not Q6_BaseColor_BaseColor Is Nothing Then QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Runs the product type copy first and then the three question groups, all against the
        ''' window stored on the first line.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the frame options color and the unit type's mulling construction method. This class
    ''' stores no series ID or product type, so it has no InitOtherFields step.
    ''' </summary>
    Private Class WindowInfo_WNPC374
        Public oWindow As AWindow

        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_MullingConstructionMethod As Question
        Public QV4_UnitType_MullingConstructionMethodAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_ColorFinish = Me.oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q2_ColorFinish_FrameOptionsColor)
            End If
            If Not Q2_ColorFinish_FrameOptionsColor Is Nothing Then QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the mulling construction method from the Unit Type group, with the same parent
        ''' fallback and answer caching as the color lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            Group3_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
            If Not Group3_UnitType Is Nothing Then Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions.Item("Mulling Construction Method")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_MullingConstructionMethod Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Q4_UnitType_MullingConstructionMethod)
            End If
            If Not Q4_UnitType_MullingConstructionMethod Is Nothing Then QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Only the two question initializers run, each guarded against a Nothing window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the window's series ID together with its product branding answer from the Unit Type
    ''' group.
    ''' </summary>
    Private Class WindowInfo_WNPC357
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's SeriesID and left at 0 when no window is given. A 0 here
        ''' therefore can also mean there was no window.
        ''' </summary>
        Public iSeriesID As Integer

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String


        ''' <summary>
        ''' Fills the only non-question field. It reads nothing written by the question
        ''' initializers, and they read nothing written by it.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iSeriesID = Me.oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
            ' The Unit Type group is looked up on this window only. If it is missing, the branding
            ' question can still come from the parent by name.
            If Not Group1_UnitType Is Nothing Then Q2_UnitType_ProductBranding = Group1_UnitType.Questions.Item("Product Branding")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oGroup, Q2_UnitType_ProductBranding)
            End If
            If Not Q2_UnitType_ProductBranding Is Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window, then the series ID, then the branding question. Each step returns
        ''' early if the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID, product branding, base color and three Frame group jamb questions.
    ''' One of the jamb questions is cached as a number rather than an answer name.
    ''' </summary>
    Private Class WindowInfo_WNPC361
        Public oWindow As AWindow
        Public iSeriesID As Integer

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String

        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_BaseColor As Question
        Public QV4_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' The three Frame questions share one group field. Q6 to Q8 are numbered after the Base
        ''' Color pair, not from 1 inside their group.
        ''' </summary>
        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_JambWidth As Question
        Public QV6_Frame_JambWidthAnswer As String
        Public Q7_Frame_OtherJambExtensionWidth As Question
        Public QV7_Frame_OtherJambExtensionWidthAnswer As String
        Public Q8_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 and is overwritten only when the custom jamb width question is resolved.
        ''' For example, a resolved question reporting 3.5 sets it to 3.5, while an unresolved one
        ''' leaves -1.
        ''' </summary>
        Public QV8_Frame_CustomJambOverallWidthFloatValue As Single = -1

        <JitInPKCaching()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iSeriesID = Me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves the product branding question the same way as the WNPC357 class, with parent
        ''' fallback and a cached backend name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then Q2_UnitType_ProductBranding = Group1_UnitType.Questions.Item("Product Branding")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oGroup, Q2_UnitType_ProductBranding)
            End If
            If Not Q2_UnitType_ProductBranding Is Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the base color answer. Both names in the lookup are Base Color, matching the
        ''' group and question names used by other classes in this region.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            Group3_BaseColor = Me.oWindow.QuestionGroups.Item("Base Color")
            If Not Group3_BaseColor Is Nothing Then Q4_BaseColor_BaseColor = Group3_BaseColor.Questions.Item("Base Color")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_BaseColor_BaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q4_BaseColor_BaseColor)
            End If
            If Not Q4_BaseColor_BaseColor Is Nothing Then QV4_BaseColor_BaseColorAnswer = Q4_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves three questions from one group. Each falls back to the parent independently, so
        ''' the local window can supply some while the parent supplies others.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Return
            Group5_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            ' One null check guards all three local lookups. A missing Frame group therefore sends
            ' every one of these questions to the parent fallback.
            If Not Group5_Frame Is Nothing Then
                Q6_Frame_JambWidth = Group5_Frame.Questions.Item("Jamb Width")
                Q7_Frame_OtherJambExtensionWidth = Group5_Frame.Questions.Item("Other Jamb Extension Width")
                Q8_Frame_CustomJambOverallWidthFreeNumeric = Group5_Frame.Questions.Item("Custom Jamb Overall Width")
            End If
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' The same scratch group variable is passed to all three FindQuestion calls. Its
                ' contents are never read after any of them.
                Dim oGroup As QuestionGroup = Nothing
                If Q6_Frame_JambWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oGroup, Q6_Frame_JambWidth)
                If Q7_Frame_OtherJambExtensionWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oGroup, Q7_Frame_OtherJambExtensionWidth)
                If Q8_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oGroup, Q8_Frame_CustomJambOverallWidthFreeNumeric)
            End If
            ' The two jamb width questions are cached by answer backend name. Only the custom
            ' width question below is read as a number.
            If Not Q6_Frame_JambWidth Is Nothing Then QV6_Frame_JambWidthAnswer = Q6_Frame_JambWidth.CurrentAnswerBackendName
            If Not Q7_Frame_OtherJambExtensionWidth Is Nothing Then QV7_Frame_OtherJambExtensionWidthAnswer = Q7_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            ' CurrentFloatValue is read instead of an answer name, because this question holds a
            ' free numeric entry. When the question is unresolved, the field keeps its initial -1.
            If Not Q8_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then QV8_Frame_CustomJambOverallWidthFloatValue = Q8_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
        End Sub

        ''' <summary>
        ''' The series ID is copied first, then the three groups, and the jamb group comes last. No
        ''' step reads another step's fields.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Captures one question: the frame vintage answer from the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNPC362
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaFrameVintage As Question
        Public QV2_Frame_LumaFrameVintageAnswer As String

        ''' <summary>
        ''' Local lookup first, then the parent by the same group and question names, then the
        ''' answer's backend name is cached if a question was found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then Q2_Frame_LumaFrameVintage = Group1_Frame.Questions.Item("Luma Frame Vintage")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_LumaFrameVintage Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", oGroup, Q2_Frame_LumaFrameVintage)
            End If
            If Not Q2_Frame_LumaFrameVintage Is Nothing Then QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' With a Nothing window the constructor still succeeds, and all three fields stay Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID and the exterior aluminum base color answer.
    ''' </summary>
    Private Class WindowInfo_WNPC363
        Public oWindow As AWindow
        Public iSeriesID As Integer

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iSeriesID = Me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' The group is called Base Color here, but the question fetched from it is the exterior
        ''' aluminum one, not the question also named Base Color.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_BaseColor = Me.oWindow.QuestionGroups.Item("Base Color")
            If Not Group1_BaseColor Is Nothing Then Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
            End If
            If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Fills the series ID before resolving the exterior base color question.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPC354
        ''' <summary>
        ''' Every initializer in this class returns early while this is Nothing, so it has to be
        ''' assigned before they run.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ''' <summary>
        ''' Q7 sits in the Base Color group alongside Q2. The number prefix is not its position
        ''' within the group.
        ''' </summary>
        Public Q7_BaseColor_InteriorAluminumBaseColor As Question
        Public QV7_BaseColor_InteriorAluminumBaseColorAnswer As String

        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_LumaFrameVintage As Question
        Public QV4_Frame_LumaFrameVintageAnswer As String

        Public Group5_Screen As QuestionGroup
        Public Q6_Screen_SliderScreenColor As Question
        Public QV6_Screen_SliderScreenColorAnswer As String

        ''' <summary>
        ''' Copies the series ID and leaves it at 0 if there is no window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iSeriesID = Me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves exterior and interior aluminum base colors from one group. Each falls back to
        ''' the parent on its own, so either can be missing while the other is set.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_BaseColor = Me.oWindow.QuestionGroups.Item("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q7_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                ' The interior question's fallback runs even if the exterior one was found
                ' locally, because each Is Nothing test is separate.
                If Q7_BaseColor_InteriorAluminumBaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oGroup, Q7_BaseColor_InteriorAluminumBaseColor)
            End If
            If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Not Q7_BaseColor_InteriorAluminumBaseColor Is Nothing Then QV7_BaseColor_InteriorAluminumBaseColorAnswer = Q7_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the frame vintage question from the Frame group, using the same fallback and
        ''' caching as the classes above.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            Group3_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not Group3_Frame Is Nothing Then Q4_Frame_LumaFrameVintage = Group3_Frame.Questions.Item("Luma Frame Vintage")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_Frame_LumaFrameVintage Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", oGroup, Q4_Frame_LumaFrameVintage)
            End If
            If Not Q4_Frame_LumaFrameVintage Is Nothing Then QV4_Frame_LumaFrameVintageAnswer = Q4_Frame_LumaFrameVintage.CurrentAnswerBackendName
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID, two Frame questions, two aluminum base colors and a screen
    ''' configuration question from three groups.
    ''' </summary>
    Private Class WindowInfo_WNPC353
        Public oWindow As AWindow
        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaFrameVintage As Question
        Public QV2_Frame_LumaFrameVintageAnswer As String
        ''' <summary>
        ''' The complete door question belongs to the Frame group alongside the vintage question,
        ''' despite its higher number.
        ''' </summary>
        Public Q7_Frame_CompleteDoor As Question
        Public QV7_Frame_CompleteDoorAnswer As String

        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ''' <summary>
        ''' The interior base color question is paired with Q4 in the Base Color group. Its number
        ''' follows the screen question, but it does not belong to that group.
        ''' </summary>
        Public Q8_BaseColor_InteriorAluminumBaseColor As Question
        Public QV8_BaseColor_InteriorAluminumBaseColorAnswer As String

        Public Group5_Screen As QuestionGroup
        Public Q6_Screen_LumaScreenConfiguration As Question
        Public QV6_Screen_LumaScreenConfigurationAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iSeriesID = Me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Fills both Frame questions. A vintage answer can be present while the complete door
        ''' answer is Nothing, and the reverse is also possible.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_LumaFrameVintage = Group1_Frame.Questions.Item("Luma Frame Vintage")
                Q7_Frame_CompleteDoor = Group1_Frame.Questions.Item("Complete Door")
            End If
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_LumaFrameVintage Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", oGroup, Q2_Frame_LumaFrameVintage)
                If Q7_Frame_CompleteDoor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oGroup, Q7_Frame_CompleteDoor)
            End If
            If Not Q2_Frame_LumaFrameVintage Is Nothing Then QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
            If Not Q7_Frame_CompleteDoor Is Nothing Then QV7_Frame_CompleteDoorAnswer = Q7_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the exterior and interior aluminum base colors. Each answer field is set only
        ''' when its own question was resolved.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return
            Group3_BaseColor = Me.oWindow.QuestionGroups.Item("Base Color")
            If Not Group3_BaseColor Is Nothing Then
                Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q8_BaseColor_InteriorAluminumBaseColor = Group3_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
                If Q8_BaseColor_InteriorAluminumBaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oGroup, Q8_BaseColor_InteriorAluminumBaseColor)
            End If
            If Not Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Not Q8_BaseColor_InteriorAluminumBaseColor Is Nothing Then QV8_BaseColor_InteriorAluminumBaseColorAnswer = Q8_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the screen configuration from the Screen group, falling back to the parent by
        ''' the same two names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Return
            Group5_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            If Not Group5_Screen Is Nothing Then Q6_Screen_LumaScreenConfiguration = Group5_Screen.Questions.Item("Luma Screen Configuration")
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q6_Screen_LumaScreenConfiguration Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", oGroup, Q6_Screen_LumaScreenConfiguration)
            End If
            If Not Q6_Screen_LumaScreenConfiguration Is Nothing Then QV6_Screen_LumaScreenConfigurationAnswer = Q6_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Runs the series ID copy and then the three group initializers, all against the window
        ''' assigned first.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's series ID and resolves no questions.
    ''' </summary>
    Private Class WindowInfo_WNPC359
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            iSeriesID = Me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' The series ID is 0 when the window is Nothing, because InitOtherFields returns before
        ''' reading it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class
#End Region

End Class
