' Builds per-window snapshots of configurator answers for the bill-of-materials script. Each
' nested WindowInfo class takes one AWindow, resolves a fixed set of question groups and questions
' by display name, and stores each question's current backend answer name as a string. Where a
' class has a constructor, it stores the window first and then runs the InitOtherFields and
' InitQuestions steps; each step returns early when the window is Nothing, leaving its fields at
' their defaults. Lookup tries the window's own groups first and asks the parent window only for
' questions still unresolved, so a child window can pick up answers it does not carry itself.
' Answers are read once, so a changed answer is seen only by a new instance.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    Partial Private Class WindowInfo_WNAIE622

        ''' <summary>
        ''' Resolves the six Frame questions, first from this window's own "Frame" group and then
        ''' from the parent window, and copies their current answers into the QV fields. The answer
        ''' step must come after both lookup steps, or a question found only on the parent would
        ''' leave its answer string Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            ' The constructor assigns oWindow before calling this method, so this guard only trips
            ' when the caller passed Nothing; every field then keeps its default of Nothing.
            If oWindow Is Nothing Then Exit Sub
            ' Group1_Frame stays Nothing when the window has no "Frame" group; questions found
            ' later through the parent window do not fill this field.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' Without this check, a window lacking the group would fail on the Questions lookups
            ' below; with it, all six question fields stay Nothing and go to the parent fallback.
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q4_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
                Q5_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q8_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                Q9_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            ' The fallback runs only for questions still Nothing. A question the window defines
            ' itself shadows the parent's copy: if this window has "Jamb Width" and the parent has
            ' it too, the local one is kept.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives the group found by each FindQuestion call; it is reused across the
                ' calls and thrown away, so the Group1_Frame field is never set from the parent.
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                ' The question field is handed to FindQuestion so that a match on the parent
                ' window can be stored in it; on no match, the field stays Nothing and the answer
                ' step below skips it.
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", tmpGroup, Q2_Frame_ExteriorFrameMaterial)
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", tmpGroup, Q3_Frame_PVCMultipurposemoulding)
                If Q4_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", tmpGroup, Q4_Frame_FrameThickness)
                If Q5_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tmpGroup, Q5_Frame_JambWidth)
                If Q8_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", tmpGroup, Q8_Frame_TransomFrameMaterial)
                If Q9_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpGroup, Q9_Frame_InteriorFrameMaterial)
            End If

            ' Copies each resolved question's backend answer name. An unresolved question leaves
            ' its QV string as Nothing, not an empty string, so readers of these fields must
            ' handle Nothing.
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            If Q4_Frame_FrameThickness IsNot Nothing Then QV4_Frame_FrameThicknessAnswer = Q4_Frame_FrameThickness.CurrentAnswerBackendName
            If Q5_Frame_JambWidth IsNot Nothing Then QV5_Frame_JambWidthAnswer = Q5_Frame_JambWidth.CurrentAnswerBackendName
            If Q8_Frame_TransomFrameMaterial IsNot Nothing Then QV8_Frame_TransomFrameMaterialAnswer = Q8_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            If Q9_Frame_InteriorFrameMaterial IsNot Nothing Then QV9_Frame_InteriorFrameMaterialAnswer = Q9_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Same lookup pattern as InitQuestions1, for the single "Frame Options Color" question in
        ''' the "Color / Finish" group. The group name contains " / " and must match the window's
        ''' group name exactly.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group6_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group6_ColorFinish IsNot Nothing Then
                Q7_ColorFinish_FrameOptionsColor = Group6_ColorFinish.Questions("Frame Options Color")
            End If
            ' Falls back to the parent window only when the local group or question was missing,
            ' using the same group and question names as the local lookup.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q7_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", tmpGroup, Q7_ColorFinish_FrameOptionsColor)
            End If


            ' The colour answer is read after the parent fallback, so an inherited colour question
            ' still yields its answer here.
            If Q7_ColorFinish_FrameOptionsColor IsNot Nothing Then QV7_ColorFinish_FrameOptionsColorAnswer = Q7_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The order matters: oWindow must be assigned before any Init call, because each Init
        ''' method tests oWindow and exits at once if it is still Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields is the first step here; it has no dependency on the question fields,
            ' and the question lookups below do not read what it sets.
            InitOtherFields()
            ' The Frame group is resolved before the Color / Finish group; the two steps touch
            ' separate fields, so either order gives the same result.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the "Slab Material" question from "Unit Type" and the "Staining mode" question from
    ''' "Color / Finish", together with their current answer names, for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIE694
        ''' <summary>
        ''' The window whose questions are read; set once by the constructor, and Nothing turns
        ''' every Init step into a no-op.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SlabMaterial As WeltaRia.Question
        ''' <summary>
        ''' Backend answer name of Slab Material at construction time, or Nothing if the question
        ''' was not found on the window or its parent.
        ''' </summary>
        Public QV2_UnitType_SlabMaterialAnswer As String
        Public Group3_ColorFinish As WeltaRia.QuestionGroup
        Public Q4_ColorFinish_Stainingmode As WeltaRia.Question
        Public QV4_ColorFinish_StainingmodeAnswer As String

        ''' <summary>
        ''' Resolves "Slab Material" locally first, then from the parent window if it is still
        ''' missing, and then reads its answer.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
            End If
            ' A window with no parent skips the fallback, so a question absent from its own groups
            ' stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", tmpGroup, Q2_UnitType_SlabMaterial)
            End If
            ' Guarded so that an unresolved question leaves QV2_UnitType_SlabMaterialAnswer at
            ' Nothing instead of raising an error on a null reference.
            If Q2_UnitType_SlabMaterial IsNot Nothing Then QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Resolves "Staining mode" in "Color / Finish" with the same local-then-parent order and
        ''' stores its answer name.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_Stainingmode = Group3_ColorFinish.Questions("Staining mode")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", tmpGroup, Q4_ColorFinish_Stainingmode)
            End If
            If Q4_ColorFinish_Stainingmode IsNot Nothing Then QV4_ColorFinish_StainingmodeAnswer = Q4_ColorFinish_Stainingmode.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' This class has no InitOtherFields step; the constructor only stores the window and
        ''' resolves the two question groups.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields, lookups and constructor as WindowInfo_WNAIE694, so both classes produce
    ''' identical snapshots for the same window.
    ''' </summary>
    Private Class WindowInfo_WNAIE695
        Public oWindow As AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SlabMaterial As WeltaRia.Question
        Public QV2_UnitType_SlabMaterialAnswer As String
        Public Group3_ColorFinish As WeltaRia.QuestionGroup
        Public Q4_ColorFinish_Stainingmode As WeltaRia.Question
        Public QV4_ColorFinish_StainingmodeAnswer As String
        ''' <summary>
        ''' The local "Unit Type" group is tried first; the parent window is consulted only when
        ''' "Slab Material" is still unresolved.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", tmpGroup, Q2_UnitType_SlabMaterial)
            End If

            If Q2_UnitType_SlabMaterial IsNot Nothing Then QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_Stainingmode = Group3_ColorFinish.Questions("Staining mode")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", tmpGroup, Q4_ColorFinish_Stainingmode)
            End If
            If Q4_ColorFinish_Stainingmode IsNot Nothing Then QV4_ColorFinish_StainingmodeAnswer = Q4_ColorFinish_Stainingmode.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the product type plus five Frame questions and the "Frame Options Color" question for
    ''' one window. It matches WindowInfo_WNAIE622's lookups except that "Interior Frame Material"
    ''' is not read.
    ''' </summary>
    Private Class WindowInfo_WNAIE426
        Public oWindow As AWindow
        ''' <summary>
        ''' Product type of the window, copied once by InitOtherFields; it keeps its default value
        ''' when the window is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String
        Public Q4_Frame_FrameThickness As WeltaRia.Question
        Public QV4_Frame_FrameThicknessAnswer As String
        Public Q5_Frame_JambWidth As WeltaRia.Question
        Public QV5_Frame_JambWidthAnswer As String
        Public Q8_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV8_Frame_TransomFrameMaterialAnswer As String
        Public Group6_ColorFinish As WeltaRia.QuestionGroup
        Public Q7_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV7_ColorFinish_FrameOptionsColorAnswer As String
        ''' <summary>
        ''' Reads only the window's ProductType. The constructor calls this method before the
        ''' question lookups, but nothing in those lookups depends on it.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub


        ''' <summary>
        ''' Resolves Exterior Frame Material, PVC moulding, Frame Thickness, Jamb Width and Transom
        ''' Frame Material. Local lookup comes first, then the parent fallback for the ones still
        ''' missing, then one answer read for each question found.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q4_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
                Q5_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q8_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", tmpGroup, Q2_Frame_ExteriorFrameMaterial)
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", tmpGroup, Q3_Frame_PVCMultipurposemoulding)
                If Q4_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", tmpGroup, Q4_Frame_FrameThickness)
                If Q5_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tmpGroup, Q5_Frame_JambWidth)
                If Q8_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", tmpGroup, Q8_Frame_TransomFrameMaterial)
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            If Q4_Frame_FrameThickness IsNot Nothing Then QV4_Frame_FrameThicknessAnswer = Q4_Frame_FrameThickness.CurrentAnswerBackendName
            If Q5_Frame_JambWidth IsNot Nothing Then QV5_Frame_JambWidthAnswer = Q5_Frame_JambWidth.CurrentAnswerBackendName
            If Q8_Frame_TransomFrameMaterial IsNot Nothing Then QV8_Frame_TransomFrameMaterialAnswer = Q8_Frame_TransomFrameMaterial.CurrentAnswerBackendName
        End Sub


        ''' <summary>
        ''' Same single-question lookup as WindowInfo_WNAIE622's InitQuestions2; the field numbers
        ''' Q7 and Group6 are shared with the Frame fields, so the Color question sits between Q5
        ''' and Q8 in the numbering.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group6_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group6_ColorFinish IsNot Nothing Then
                Q7_ColorFinish_FrameOptionsColor = Group6_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q7_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", tmpGroup, Q7_ColorFinish_FrameOptionsColor)
            End If
            If Q7_ColorFinish_FrameOptionsColor IsNot Nothing Then QV7_ColorFinish_FrameOptionsColorAnswer = Q7_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Runs the three steps in order after storing the window; any of them becomes a no-op when
        ''' oWindow is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the product type, two pairs of CAD filter fields and three Frame questions with their
    ''' answers for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIE431
        Public oWindow As AWindow
        Public iPType As WeltaRia.ProductTypes
        'Cad filter info
        Public CFNotSet_ICAP263 As Boolean = True
        Public CF_ICAP263 As Boolean
        ''' <summary>
        ''' Each CFNotSet_ flag starts True while its matching CF_ value starts False; nothing in
        ''' this class changes either field, so code that uses the pair sets them.
        ''' </summary>
        Public CFNotSet_AcI45C1 As Boolean = True
        Public CF_AcI45C1 As Boolean

        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String
        Public Q4_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV4_Frame_TransomFrameMaterialAnswer As String
        ''' <summary>
        ''' Copies the window's ProductType into iPType, or does nothing when the window is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Here Transom Frame Material is field Q4, whereas WindowInfo_WNAIE426 stores the same
        ''' question as Q8, so fields with the same number do not hold the same question across
        ''' classes.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q4_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", tmpGroup, Q2_Frame_ExteriorFrameMaterial)
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", tmpGroup, Q3_Frame_PVCMultipurposemoulding)
                If Q4_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", tmpGroup, Q4_Frame_TransomFrameMaterial)
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            If Q4_Frame_TransomFrameMaterial IsNot Nothing Then QV4_Frame_TransomFrameMaterialAnswer = Q4_Frame_TransomFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Only the Frame lookups run; this class has no InitQuestions2 step.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the two storm-door preparation questions from the "Frame" group and their answer
    ''' names; it has no product type or CAD filter fields.
    ''' </summary>
    Private Class WindowInfo_WNAIE408
        Public oWindow As AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_PrepFrameforStormDoor As WeltaRia.Question
        Public QV2_Frame_PrepFrameforStormDoorAnswer As String
        Public Q3_Frame_PrepBrickmouldforStormDoor As WeltaRia.Question
        Public QV3_Frame_PrepBrickmouldforStormDoorAnswer As String

        ''' <summary>
        ''' Both storm-door questions are read locally first; each one that is still missing is then
        ''' looked up on the parent by the same group and question names.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_PrepFrameforStormDoor = Group1_Frame.Questions("Prep Frame for Storm Door")
                Q3_Frame_PrepBrickmouldforStormDoor = Group1_Frame.Questions("Prep Brickmould for Storm Door")

            End If
            ' tmpGroup collects the parent's group only for the call's sake; Group1_Frame still
            ' reflects the local window alone.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_PrepFrameforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame for Storm Door", tmpGroup, Q2_Frame_PrepFrameforStormDoor)
                If Q3_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", tmpGroup, Q3_Frame_PrepBrickmouldforStormDoor)
            End If

            ' If only one of the two questions resolves, only its answer is filled; the other QV
            ' field stays Nothing.
            If Q2_Frame_PrepFrameforStormDoor IsNot Nothing Then QV2_Frame_PrepFrameforStormDoorAnswer = Q2_Frame_PrepFrameforStormDoor.CurrentAnswerBackendName
            If Q3_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then QV3_Frame_PrepBrickmouldforStormDoorAnswer = Q3_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Single step after storing the window, since all the questions this class needs are in
        ''' the "Frame" group.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the product type, eleven CAD filter value/flag pairs and three Hardware questions
    ''' with their answers for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIE206
        Public oWindow As AWindow
        Public iPType As WeltaRia.ProductTypes
        'Cad filter info
        Public CFNotSet_A11I519Crt As Boolean = True
        ''' <summary>
        ''' As with every pair below, the CF_ value defaults to False and its CFNotSet_ partner to
        ''' True; this class only declares them.
        ''' </summary>
        Public CF_A11I519Crt As Boolean

        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean

        Public CFNotSet_A11I519Clt As Boolean = True
        Public CF_A11I519Clt As Boolean

        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean

        Public CFNotSet_A11I520Clt As Boolean = True
        Public CF_A11I520Clt As Boolean

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean

        Public CFNotSet_A11I521Clt As Boolean = True
        Public CF_A11I521Clt As Boolean

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        Public CFNotSet_A11I522Clt As Boolean = True
        Public CF_A11I522Clt As Boolean

        Public CFNotSet_AcI532Cstkw As Boolean = True
        Public CF_AcI532Cstkw As Boolean

        Public CFNotSet_AcI532Cwstk As Boolean = True
        Public CF_AcI532Cwstk As Boolean
        ''' <summary>
        ''' Hardware Type, Level 40 Security Package and Prep Wood Frame for Security Plate are
        ''' numbered Q2, Q3 and Q4 in this class.
        ''' </summary>
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_HardwareType As WeltaRia.Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        Public Q3_Hardware_Level40SecurityPackage As WeltaRia.Question
        Public QV3_Hardware_Level40SecurityPackageAnswer As String
        Public Q4_Hardware_PrepWoodFrameforSecurityPlate As WeltaRia.Question
        Public QV4_Hardware_PrepWoodFrameforSecurityPlateAnswer As String
        ''' <summary>
        ''' Sets iPType from the window; runs before InitQuestions1 in the constructor.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub


        ''' <summary>
        ''' Resolves the three Hardware questions from the local "Hardware" group, falls back to the
        ''' parent for any that are missing, and then reads each answer that was found.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
                Q3_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
                Q4_Hardware_PrepWoodFrameforSecurityPlate = Group1_Hardware.Questions("Prep Wood Frame for Security Plate")
            End If
            ' The three fallback calls are independent: if only "Level 40 Security Package" is
            ' missing locally, only that one is requested from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpGroup, Q2_Hardware_HardwareType)
                If Q3_Hardware_Level40SecurityPackage Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", tmpGroup, Q3_Hardware_Level40SecurityPackage)
                If Q4_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Prep Wood Frame for Security Plate", tmpGroup, Q4_Hardware_PrepWoodFrameforSecurityPlate)
            End If
            ' Answers are read only after both lookup passes, so a question inherited from the
            ' parent still gets its answer name.
            If Q2_Hardware_HardwareType IsNot Nothing Then QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            If Q3_Hardware_Level40SecurityPackage IsNot Nothing Then QV3_Hardware_Level40SecurityPackageAnswer = Q3_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            If Q4_Hardware_PrepWoodFrameforSecurityPlate IsNot Nothing Then QV4_Hardware_PrepWoodFrameforSecurityPlateAnswer = Q4_Hardware_PrepWoodFrameforSecurityPlate.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Stores the window, then copies the product type and resolves the Hardware questions;
        ''' with a Nothing window both steps exit at once.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class


    Partial Private Class WindowInfo_WNAIE208
        ''' <summary>
        ''' The window that InitOtherFields and InitQuestions1 read; both exit at once while it is
        ''' Nothing.
        ''' </summary>
        Public oWindow As AWindow
        'Cad filter info
        Public CF_A11I519Crt As Boolean

        ''' <summary>
        ''' The CF_ fields in this class have no CFNotSet_ partners, unlike WindowInfo_WNAIE206, so
        ''' each one starts at False with no separate flag.
        ''' </summary>
        Public CF_A11I517C1 As Boolean

        Public CF_A11I519Clt As Boolean

        Public CF_A11I517C2 As Boolean

        Public CF_A11I520Clt As Boolean

        Public CF_A11I517C3 As Boolean

        Public CF_A11I521Clt As Boolean

        Public CF_A11I517C4 As Boolean

        Public CF_A11I522Clt As Boolean

        Public CF_AcI532Cstkw As Boolean

        Public CF_AcI532Cwstk As Boolean
        ''' <summary>
        ''' Holds the same three Hardware questions as WindowInfo_WNAIE206, but numbered
        ''' differently: Level 40 Security Package is Q2, Prep Wood Frame for Security Plate is Q3
        ''' and Hardware Type is Q4.
        ''' </summary>
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_Level40SecurityPackage As WeltaRia.Question
        Public QV2_Hardware_Level40SecurityPackageAnswer As String
        Public Q3_Hardware_PrepWoodFrameforSecurityPlate As WeltaRia.Question
        Public QV3_Hardware_PrepWoodFrameforSecurityPlateAnswer As String
        Public Q4_Hardware_HardwareType As WeltaRia.Question
        Public QV4_Hardware_HardwareTypeAnswer As String
        ''' <summary>
        ''' Copies the window's ProductType into iPType, or does nothing when oWindow is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub


        ''' <summary>
        ''' Resolves the three Hardware questions in the order Level 40, Prep Wood Frame, Hardware
        ''' Type, using local lookup and then the parent fallback, and then stores their answer
        ''' names.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
                Q3_Hardware_PrepWoodFrameforSecurityPlate = Group1_Hardware.Questions("Prep Wood Frame for Security Plate")
                Q4_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")

            End If
            ' Only questions still Nothing after the local lookup go to the parent, so a locally
            ' answered question is never replaced by the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Hardware_Level40SecurityPackage Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", tmpGroup, Q2_Hardware_Level40SecurityPackage)
                If Q3_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Prep Wood Frame for Security Plate", tmpGroup, Q3_Hardware_PrepWoodFrameforSecurityPlate)
                If Q4_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpGroup, Q4_Hardware_HardwareType)
            End If
            ' Each QV field is set only when its question was found; otherwise it keeps Nothing.
            If Q2_Hardware_Level40SecurityPackage IsNot Nothing Then QV2_Hardware_Level40SecurityPackageAnswer = Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            If Q3_Hardware_PrepWoodFrameforSecurityPlate IsNot Nothing Then QV3_Hardware_PrepWoodFrameforSecurityPlateAnswer = Q3_Hardware_PrepWoodFrameforSecurityPlate.CurrentAnswerBackendName
            If Q4_Hardware_HardwareType IsNot Nothing Then QV4_Hardware_HardwareTypeAnswer = Q4_Hardware_HardwareType.CurrentAnswerBackendName
        End Sub

    End Class

End Class
