' Copies configuration data from a window, and in one class from a grille application, into plain
' fields that hold the values read at construction. Each nested info class stores its source
' object in the constructor and then runs its Init methods in a fixed sequence. Every Init method
' returns at once when that source is Nothing, so a missing source leaves all fields at their
' declared defaults. A question is looked up first in a named group on the window itself; only
' questions still missing are then searched on the parent window with FindQuestion. For each
' question found, its CurrentAnswerBackendName is copied into a paired string field, and a
' dimension's Value is copied into a Single that otherwise stays -1.
Imports ZALDETIA.LogicalDefinition
Imports WeltaRia.DataAccess
Imports WeltaRia.Interface
Imports WeltaRia.Library

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Window Information Classes"

    Private Partial Class WindowInfo_WNPC243
        ''' <summary>
        ''' Starts as ProductTypes.Unknown; nothing in InitQuestions2, InitDimensions or the
        ''' constructor body below assigns it.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.Unknown
        ''' <summary>
        ''' Each CFNotSet_ flag here starts True; none of InitQuestions2, InitDimensions or the
        ''' constructor changes any of them, so construction alone leaves every one True.
        ''' </summary>
        Public CFNotSet_A15I431Cclp As Boolean = True
        Public CFNotSet_A16I431Cclp As Boolean = True
        Public CFNotSet_AcI431Cf As Boolean = True
        Public CFNotSet_A13I509Cstp1 As Boolean = True
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CFNotSet_A13I510Cstp1 As Boolean = True
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CFNotSet_A13I511Cstp1 As Boolean = True
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CFNotSet_A13I512Cstp1 As Boolean = True
        ''' <summary>
        ''' Sentinel default: stays -1 when oWindow is Nothing or when FindDimension yields no
        ''' "Frame Height" dimension, and is replaced only by a value actually read from that
        ''' dimension.
        ''' </summary>
        Public DV6_FrameHeightValue As Single = -1
        ''' <summary>
        ''' Resolves the five "Color / Finish" questions and snapshots their answers in three
        ''' stages: the window's own group, then the parent window for any question still
        ''' unresolved, then a copy of each found answer's backend name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            ' The group is fetched by its display text; the null check that follows covers the
            ' case where the window has no such group, leaving all five question fields unresolved
            ' for the parent fallback.
            Group4_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If (Group4_ColorFinish IsNot Nothing) Then
                Q5_ColorFinish_FrameOptionsColor = Group4_ColorFinish.Questions.Item("Frame Options Color")
                Q7_ColorFinish_PaintColor = Group4_ColorFinish.Questions.Item("Paint Color")
                Q8_ColorFinish_ExteriorColor = Group4_ColorFinish.Questions.Item("Exterior Color")
                Q9_ColorFinish_ExteriorFrameStopperColor = Group4_ColorFinish.Questions.Item("Exterior Frame Stopper Color")
                Q10_ColorFinish_ExteriorFramePaintColors = Group4_ColorFinish.Questions.Item("Exterior Frame Paint Colors")
            End If
            ' The fallback runs only when a parent exists, and each FindQuestion call is guarded
            ' by its own Is Nothing test. A question the window itself supplied is therefore never
            ' replaced by the parent's. For example, if only "Paint Color" is missing locally,
            ' exactly one FindQuestion call is made.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' Scratch holder for the group FindQuestion reports; every call writes into the
                ' same variable and nothing reads it afterwards, so only the question argument
                ' matters here.
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q5_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", qg, Q5_ColorFinish_FrameOptionsColor)
                If Q7_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qg, Q7_ColorFinish_PaintColor)
                If Q8_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qg, Q8_ColorFinish_ExteriorColor)
                If Q9_ColorFinish_ExteriorFrameStopperColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", qg, Q9_ColorFinish_ExteriorFrameStopperColor)
                If Q10_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", qg, Q10_ColorFinish_ExteriorFramePaintColors)
            End If
            ' Answers are copied once, at construction. If a question was found neither on the
            ' window nor on the parent, its answer field is not assigned at all.
            If Q5_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV5_ColorFinish_FrameOptionsColorAnswer = Q5_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Q7_ColorFinish_PaintColor IsNot Nothing Then
                QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Q8_ColorFinish_ExteriorColor IsNot Nothing Then
                QV8_ColorFinish_ExteriorColorAnswer = Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q9_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
                QV9_ColorFinish_ExteriorFrameStopperColorAnswer = Q9_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
            End If
            If Q10_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                QV10_ColorFinish_ExteriorFramePaintColorsAnswer = Q10_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Reads the free "Frame Height" dimension into D6_FrameHeightFree and copies its Value
        ''' into DV6_FrameHeightValue when one is found.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If (oWindow Is Nothing) Then Exit Sub
            ' The field itself is handed to FindDimension to fill; the null test right after is
            ' what decides whether the -1 default is overwritten.
            oWindow.FindDimension("Frame Height", D6_FrameHeightFree)
            If D6_FrameHeightFree IsNot Nothing Then
                DV6_FrameHeightValue = D6_FrameHeightFree.Value
            End If
        End Sub
        ''' <summary>
        ''' oWindow must be assigned before any Init call, because each Init method exits
        ''' immediately on a Nothing window. The Init calls each fill their own fields and read none
        ''' of each other's results.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitDimensions()
        End Sub
    End Class ' WindowInfo_WNPC243
    ''' <summary>
    ''' Snapshot of one window's product type, its "Color / Finish" answers, its "Frame" answers and
    ''' its frame height. Construction with a Nothing window leaves iPType Unknown, every question
    ''' and answer field Nothing, and DV7_FrameHeightValue at -1.
    ''' </summary>
    Private Class WindowInfo_WNPC244
        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.Unknown
        ''' <summary>
        ''' Each CFNotSet_ flag is paired with a CF_ Boolean of the same suffix. The flags start
        ''' True and the CF_ values start False, and no method of this class assigns either of them.
        ''' </summary>
        Public CFNotSet_HasOutswingMainWindow As Boolean = True
        Public CF_HasOutswingMainWindow As Boolean
        Public CFNotSet_AcI45C1p As Boolean = True
        Public CF_AcI45C1p As Boolean
        Public CFNotSet_AcI45C2p As Boolean = True
        Public CF_AcI45C2p As Boolean
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        Public Q3_ColorFinish_ExteriorPaintColor As WeltaRia.Question
        Public QV3_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q4_ColorFinish_ExteriorFramePaintColors As WeltaRia.Question
        Public QV4_ColorFinish_ExteriorFramePaintColorsAnswer As String
        Public Q5_ColorFinish_InteriorPaintColor As WeltaRia.Question
        Public QV5_ColorFinish_InteriorPaintColorAnswer As String
        Public Q6_ColorFinish_InteriorFramePaintColors As WeltaRia.Question
        Public QV6_ColorFinish_InteriorFramePaintColorsAnswer As String
        Public Group8_Frame As WeltaRia.QuestionGroup
        Public Q9_Frame_FrameThickness As WeltaRia.Question
        Public QV9_Frame_FrameThicknessAnswer As String
        Public Q10_Frame_JambWidth As WeltaRia.Question
        Public QV10_Frame_JambWidthAnswer As String
        Public Q11_Frame_BaseJambDepth As WeltaRia.Question
        Public QV11_Frame_BaseJambDepthAnswer As String
        Public Q12_Frame_OtherJambExtensionWidth As WeltaRia.Question
        Public QV12_Frame_OtherJambExtensionWidthAnswer As String
        Public D7_FrameHeightFree As WeltaRia.Dimension
        ''' <summary>
        ''' Left at -1 unless InitDimensions finds the "Frame Height" dimension.
        ''' </summary>
        Public DV7_FrameHeightValue As Single = -1
        ''' <summary>
        ''' Copies the window's ProductType into iPType; skipped on a Nothing window, which keeps
        ''' Unknown.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Resolves five "Color / Finish" questions: first from the window's own group, then from
        ''' the parent window for any still Nothing. Each found question's backend answer name is
        ''' copied into its QV field.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            ' A group the window lacks comes back Nothing, which leaves all five questions
            ' unresolved; the parent lookup below can still fill them.
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If (Group1_ColorFinish IsNot Nothing) Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions.Item("Frame Options Color")
                Q3_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions.Item("Exterior Paint Color")
                Q4_ColorFinish_ExteriorFramePaintColors = Group1_ColorFinish.Questions.Item("Exterior Frame Paint Colors")
                Q5_ColorFinish_InteriorPaintColor = Group1_ColorFinish.Questions.Item("Interior Paint Color")
                Q6_ColorFinish_InteriorFramePaintColors = Group1_ColorFinish.Questions.Item("Interior Frame Paint Colors")
            End If
            ' Only unresolved questions are searched on the parent, so the window's own answers
            ' take precedence over inherited ones.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", qg, Q2_ColorFinish_FrameOptionsColor)
                If Q3_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", qg, Q3_ColorFinish_ExteriorPaintColor)
                If Q4_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", qg, Q4_ColorFinish_ExteriorFramePaintColors)
                If Q5_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", qg, Q5_ColorFinish_InteriorPaintColor)
                If Q6_ColorFinish_InteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", qg, Q6_ColorFinish_InteriorFramePaintColors)
            End If
            ' A question found in neither place leaves its answer string Nothing, its declared
            ' default.
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Q3_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                QV3_ColorFinish_ExteriorPaintColorAnswer = Q3_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Q4_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                QV4_ColorFinish_ExteriorFramePaintColorsAnswer = Q4_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
            End If
            If Q5_ColorFinish_InteriorPaintColor IsNot Nothing Then
                QV5_ColorFinish_InteriorPaintColorAnswer = Q5_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_InteriorFramePaintColors IsNot Nothing Then
                QV6_ColorFinish_InteriorFramePaintColorsAnswer = Q6_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Same two-stage lookup as InitQuestions1, but against the "Frame" group and its four jamb
        ''' and thickness questions. It is independent of the color questions, so the constructor's
        ''' call order between the two does not change their results.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            ' The group name passed to FindQuestion below must match this text for the parent
            ' fallback to target the same group.
            Group8_Frame = oWindow.QuestionGroups.Item("Frame")
            If (Group8_Frame IsNot Nothing) Then
                Q9_Frame_FrameThickness = Group8_Frame.Questions.Item("Frame Thickness")
                Q10_Frame_JambWidth = Group8_Frame.Questions.Item("Jamb Width")
                Q11_Frame_BaseJambDepth = Group8_Frame.Questions.Item("Base Jamb Depth")
                Q12_Frame_OtherJambExtensionWidth = Group8_Frame.Questions.Item("Other Jamb Extension Width")
            End If
            ' For example, a window whose own "Frame" group has "Jamb Width" but not "Frame
            ' Thickness" keeps its local "Jamb Width" question. It takes only "Frame Thickness"
            ' from the parent, if the parent has it.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q9_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", qg, Q9_Frame_FrameThickness)
                If Q10_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q10_Frame_JambWidth)
                If Q11_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", qg, Q11_Frame_BaseJambDepth)
                If Q12_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q12_Frame_OtherJambExtensionWidth)
            End If
            If Q9_Frame_FrameThickness IsNot Nothing Then
                QV9_Frame_FrameThicknessAnswer = Q9_Frame_FrameThickness.CurrentAnswerBackendName
            End If
            If Q10_Frame_JambWidth IsNot Nothing Then
                QV10_Frame_JambWidthAnswer = Q10_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q11_Frame_BaseJambDepth IsNot Nothing Then
                QV11_Frame_BaseJambDepthAnswer = Q11_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If Q12_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV12_Frame_OtherJambExtensionWidthAnswer = Q12_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Looks only on the window itself via FindDimension; unlike questions, no parent fallback
        ''' is attempted here.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If (oWindow Is Nothing) Then Exit Sub
            oWindow.FindDimension("Frame Height", D7_FrameHeightFree)
            If D7_FrameHeightFree IsNot Nothing Then
                DV7_FrameHeightValue = D7_FrameHeightFree.Value
            End If
        End Sub
        ''' <summary>
        ''' Stores the window first, since each Init method reads oWindow and returns early on
        ''' Nothing, then fills product type, questions and the frame-height dimension.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitDimensions()
        End Sub
    End Class ' WindowInfo_WNPC244
    ''' <summary>
    ''' Holds the "Base Color" answer of one window, resolved locally first and then from the parent
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNPC203
        Public oWindow As AWindow
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            ' The group and the question share the same text, "Base Color", so both lookups below
            ' use that string twice.
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                ' Consulted only when the window's own group yields no question, including when
                ' the group itself is missing.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qg, Q2_BaseColor_BaseColor)
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Only one Init step exists, so a Nothing window simply leaves all three fields Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class ' WindowInfo_WNPC203
    ''' <summary>
    ''' Holds the "Base Color" answer and two "Door Panel" answers of one window, each resolved
    ''' locally first and then from the parent window.
    ''' </summary>
    Private Class WindowInfo_WNPC210
        Public oWindow As AWindow
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_DoorPanel As WeltaRia.QuestionGroup
        Public Q4_DoorPanel_StandardGlazingMethod As WeltaRia.Question
        Public QV4_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q5_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV5_DoorPanel_DoorGlassFamilyAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If (Group1_BaseColor IsNot Nothing) Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qg, Q2_BaseColor_BaseColor)
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves "Standard Glazing Method" and "Door Glass Family", each independently falling
        ''' back to the parent when the window's "Door Panel" group lacks it.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group3_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If (Group3_DoorPanel IsNot Nothing) Then
                Q4_DoorPanel_StandardGlazingMethod = Group3_DoorPanel.Questions.Item("Standard Glazing Method")
                Q5_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions.Item("Door Glass Family")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                ' Each question is checked separately, so one can come from the window and the
                ' other from the parent.
                If Q4_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", qg, Q4_DoorPanel_StandardGlazingMethod)
                If Q5_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", qg, Q5_DoorPanel_DoorGlassFamily)
            End If
            If Q4_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV4_DoorPanel_StandardGlazingMethodAnswer = Q4_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q5_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV5_DoorPanel_DoorGlassFamilyAnswer = Q5_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The two Init steps touch disjoint fields; both are skipped when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class ' WindowInfo_WNPC210
    ''' <summary>
    ''' Stores the window's base product type as text plus three unset cached-flag pairs; no
    ''' question or dimension is read.
    ''' </summary>
    Private Class WindowInfo_WNPC214
        Public oWindow As AWindow
        ''' <summary>
        ''' Nothing until InitOtherFields runs against a non-Nothing window.
        ''' </summary>
        Public sBasePType As String
        Public CFNotSet_IsThermoInTrackPoint As Boolean = True
        Public CF_IsThermoInTrackPoint As Boolean
        Public CFNotSet_AcI873Cmts As Boolean = True
        Public CF_AcI873Cmts As Boolean
        Public CFNotSet_AcI873Cpts As Boolean = True
        Public CF_AcI873Cpts As Boolean
        ''' <summary>
        ''' Converts BaseProductType with ToString, so the field holds its text form rather than the
        ''' value itself.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        ''' <summary>
        ''' A Nothing window leaves sBasePType Nothing, every CFNotSet_ flag True and every CF_
        ''' value False.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class ' WindowInfo_WNPC214
    ''' <summary>
    ''' Snapshot of one window's product type, grille pattern index, "Door Panel", "Sidelite Panel"
    ''' and "Unit Type" answers, with three cached-flag pairs that construction leaves unset.
    ''' </summary>
    Private Class WindowInfo_WNPC215
        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.Unknown
        ''' <summary>
        ''' Remains 0 when no grille pattern is found on the window or its parent.
        ''' </summary>
        Public iGPI As Integer
        Public CFNotSet_IsThermoInTrackPoint As Boolean = True
        Public CF_IsThermoInTrackPoint As Boolean
        Public CFNotSet_AcI590Ctypical As Boolean = True
        Public CF_AcI590Ctypical As Boolean
        Public CFNotSet_IsThisAHingeDoor As Boolean = True
        Public CF_IsThisAHingeDoor As Boolean
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_StandardGlazingMethod As WeltaRia.Question
        Public QV2_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q3_DoorPanel_StandardGlassStrength As WeltaRia.Question
        Public QV3_DoorPanel_StandardGlassStrengthAnswer As String
        ''' <summary>
        ''' The numeric prefixes interleave across groups (Q5 and Q6 belong to "Sidelite Panel", Q10
        ''' to "Unit Type"). Lookups go by the quoted names, so the numbers do not affect which
        ''' question is fetched.
        ''' </summary>
        Public Q7_DoorPanel_GlassSize As WeltaRia.Question
        Public QV7_DoorPanel_GlassSizeAnswer As String
        Public Q8_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV8_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q11_DoorPanel_StandardGlazingType As WeltaRia.Question
        Public QV11_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q12_DoorPanel_EnergeticGlass As WeltaRia.Question
        Public QV12_DoorPanel_EnergeticGlassAnswer As String
        Public Group4_SidelitePanel As WeltaRia.QuestionGroup
        Public Q5_SidelitePanel_SideliteStandardGlazingMethod As WeltaRia.Question
        Public QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Q6_SidelitePanel_SideliteStandardGlassStrength As WeltaRia.Question
        Public QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer As String
        Public Group9_UnitType As WeltaRia.QuestionGroup
        Public Q10_UnitType_CommodityDoor As WeltaRia.Question
        Public QV10_UnitType_CommodityDoorAnswer As String
        ''' <summary>
        ''' Reads the product type and, when GetGrillePatternFromThisOrParent returns a pattern,
        ''' copies its GPI into iGPI.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
            Dim gp As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            ' Guards the case where neither the window nor its parent carries a pattern; iGPI then
            ' keeps 0.
            If (gp IsNot Nothing) Then
                iGPI = gp.GPI
            End If
        End Sub
        ''' <summary>
        ''' Resolves six "Door Panel" questions, locally first and then from the parent window for
        ''' each one still missing, and copies each found answer's backend name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions.Item("Standard Glazing Method")
                Q3_DoorPanel_StandardGlassStrength = Group1_DoorPanel.Questions.Item("Standard Glass Strength")
                Q7_DoorPanel_GlassSize = Group1_DoorPanel.Questions.Item("Glass Size")
                Q8_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q11_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions.Item("Standard Glazing Type")
                Q12_DoorPanel_EnergeticGlass = Group1_DoorPanel.Questions.Item("Energetic Glass")
            End If
            ' For example, with no local "Door Panel" group but a parent that has all six
            ' questions, all six FindQuestion calls run and all six answers come from the parent.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", qg, Q2_DoorPanel_StandardGlazingMethod)
                If Q3_DoorPanel_StandardGlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", qg, Q3_DoorPanel_StandardGlassStrength)
                If Q7_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", qg, Q7_DoorPanel_GlassSize)
                If Q8_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", qg, Q8_DoorPanel_DoorGlassFamily)
                If Q11_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", qg, Q11_DoorPanel_StandardGlazingType)
                If Q12_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", qg, Q12_DoorPanel_EnergeticGlass)
            End If
            If Q2_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV2_DoorPanel_StandardGlazingMethodAnswer = Q2_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_StandardGlassStrength IsNot Nothing Then
                QV3_DoorPanel_StandardGlassStrengthAnswer = Q3_DoorPanel_StandardGlassStrength.CurrentAnswerBackendName
            End If
            If Q7_DoorPanel_GlassSize IsNot Nothing Then
                QV7_DoorPanel_GlassSizeAnswer = Q7_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            If Q8_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV8_DoorPanel_DoorGlassFamilyAnswer = Q8_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q11_DoorPanel_StandardGlazingType IsNot Nothing Then
                QV11_DoorPanel_StandardGlazingTypeAnswer = Q11_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If
            If Q12_DoorPanel_EnergeticGlass IsNot Nothing Then
                QV12_DoorPanel_EnergeticGlassAnswer = Q12_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves the two "Sidelite Panel" questions with the same local-then-parent order.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group4_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If (Group4_SidelitePanel IsNot Nothing) Then
                Q5_SidelitePanel_SideliteStandardGlazingMethod = Group4_SidelitePanel.Questions.Item("Sidelite Standard Glazing Method")
                Q6_SidelitePanel_SideliteStandardGlassStrength = Group4_SidelitePanel.Questions.Item("Sidelite Standard Glass Strength")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q5_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", qg, Q5_SidelitePanel_SideliteStandardGlazingMethod)
                If Q6_SidelitePanel_SideliteStandardGlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glass Strength", qg, Q6_SidelitePanel_SideliteStandardGlassStrength)
            End If
            If Q5_SidelitePanel_SideliteStandardGlazingMethod IsNot Nothing Then
                QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q5_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q6_SidelitePanel_SideliteStandardGlassStrength IsNot Nothing Then
                QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer = Q6_SidelitePanel_SideliteStandardGlassStrength.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves the single "Unit Type" question "Commodity Door" with the same
        ''' local-then-parent order.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Exit Sub
            Group9_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If (Group9_UnitType IsNot Nothing) Then
                Q10_UnitType_CommodityDoor = Group9_UnitType.Questions.Item("Commodity Door")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim qg As WeltaRia.QuestionGroup = Nothing
                If Q10_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", qg, Q10_UnitType_CommodityDoor)
            End If
            If Q10_UnitType_CommodityDoor IsNot Nothing Then
                QV10_UnitType_CommodityDoorAnswer = Q10_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Runs InitOtherFields and the three question steps; each reads only oWindow and writes
        ''' its own fields, and all return at once when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class ' WindowInfo_WNPC215
    ''' <summary>
    ''' Snapshot of one grille application: its GAI and its "Grille Color" answer.
    ''' </summary>
    Private Class GrilleAppInfo_WNPC215
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the constructor receives Nothing.
        ''' </summary>
        Public iGAI As Integer
        Public Q13_ga_GrilleColor As WeltaRia.Question
        Public QV13_ga_GrilleColorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If (ga Is Nothing) Then Exit Sub
            iGAI = ga.GAI
        End Sub
        ''' <summary>
        ''' Reads "Grille Color" from ga's own Questions only; there is no parent fallback, so a
        ''' missing question leaves both fields Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If (ga Is Nothing) Then Exit Sub
            Q13_ga_GrilleColor = ga.Questions.Item("Grille Color")
            If Q13_ga_GrilleColor IsNot Nothing Then
                QV13_ga_GrilleColorAnswer = Q13_ga_GrilleColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' ga must be set before the Init calls, since both return immediately when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class ' GrilleAppInfo_WNPC215

#End Region ' Window Information Classes

End Class
