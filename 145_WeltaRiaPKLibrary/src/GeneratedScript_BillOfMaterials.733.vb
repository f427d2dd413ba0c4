' Builds small per-window holders that gather named configuration questions and copy their current
' answers into string fields. Each holder's constructor stores the window first and then runs its
' InitQuestions methods in a fixed order. Each InitQuestions method looks up one question group on
' the window by display name and takes the named questions from it. Any question still unresolved
' is then requested from the parent window through FindQuestion. Each question that is found has
' its CurrentAnswerBackendName copied into the matching QV string field, so the answers are a
' snapshot taken at construction. Paired CFNotSet_ and CF_ Boolean fields start with the flag True
' and the value False until something assigns them.
Imports WeltaRia
Imports System


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV439


        ''' <summary>
        ''' The constructor clears iPType, raises every listed CFNotSet_ flag, stores the window,
        ''' and then runs InitOtherFields, InitQuestions1 and InitQuestions2 in that order. Both the
        ''' flags and oWindow are set before the Init calls, so those methods already see the window
        ''' and a True flag for every listed pair.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            iPType = Nothing
            ' The flags are raised in the constructor body, not by field initializers, so they are
            ' True before any Init call runs. A CF_ field declared without an initializer starts
            ' as False.
            CFNotSet_A11I519Clt = True
            CFNotSet_A11I519Cac = True
            CFNotSet_A11I519Csa = True
            CFNotSet_A11I517C1 = True
            CFNotSet_A11I519Crt = True
            CFNotSet_A11I517C2 = True
            CFNotSet_A11I520Crt = True
            CFNotSet_A11I520Cac = True
            CFNotSet_A11I520Csa = True
            CFNotSet_A11I517C3 = True
            CFNotSet_A11I521Crt = True
            CFNotSet_A11I521Cac = True
            CFNotSet_A11I521Csa = True
            CFNotSet_A11I517C4 = True
            CFNotSet_A11I522Crt = True
            CFNotSet_A11I522Cac = True
            CFNotSet_A11I522Csa = True
            CFNotSet_ICAP28 = True
            CFNotSet_A11I519Csl = True
            CFNotSet_A11I520Csl = True
            CFNotSet_A11I521Csl = True
            CFNotSet_A11I522Csl = True
            CFNotSet_A11I547Cac = True
            CFNotSet_A11I547Clt = True
            CFNotSet_A11I547Csa = True
            CFNotSet_A11I547Crt = True
            CFNotSet_A11I548Cac = True
            CFNotSet_A11I548Crt = True
            CFNotSet_A11I548Csa = True
            CFNotSet_A11I549Cac = True
            CFNotSet_A11I549Crt = True
            CFNotSet_A11I549Csa = True
            CFNotSet_A11I550Cac = True
            CFNotSet_A11I550Crt = True
            CFNotSet_A11I550Csa = True
            CFNotSet_A11I519Cfd = True
            CFNotSet_A11I520Cfd = True
            CFNotSet_A11I521Cfd = True
            CFNotSet_A11I522Cfd = True
            CFNotSet_IsSlab1CustomCutWidth = True
            CFNotSet_IsSlab2CustomCutWidth = True
            CFNotSet_IsSlab3CustomCutWidth = True
            CFNotSet_IsSlab4CustomCutWidth = True
            CFNotSet_A11I520Clt = True
            CFNotSet_A11I521Clt = True
            CFNotSet_A11I522Clt = True
            ' This must stay ahead of the Init calls. The InitQuestions methods shown in the
            ' sibling holders return at once when oWindow is Nothing.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Resolves the Frame group's "Frame Thickness" and "Wood Extension Type" questions and records
    ''' their current answers. The holder has no CF_ fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV525
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_FrameThickness As Question
        ''' <summary>
        ''' Holds the question's CurrentAnswerBackendName as read once during construction. It stays
        ''' Nothing when neither the window nor its parent supplies the question.
        ''' </summary>
        Public QV2_Frame_FrameThicknessAnswer As String
        Public Q3_Frame_WoodExtensionType As Question
        Public QV3_Frame_WoodExtensionTypeAnswer As String

        ''' <summary>
        ''' Resolution has three stages: the window's own group, then the parent window for any
        ''' question still Nothing, then reading the answer for each question that was resolved.
        ''' Each later stage depends on the fields the earlier stages filled.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' With no window, the group, question and answer fields all stay Nothing; the method
            ' does not throw.
            If oWindow Is Nothing Then
                Return
            End If
            ' The group is fetched by its display name, so a renamed group on the window leaves
            ' Group1_Frame Nothing and sends both questions to the parent lookup.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' The questions are only read from the group when it exists. A missing group would
            ' otherwise fail when its Questions collection is indexed.
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
                Q3_Frame_WoodExtensionType = Group1_Frame.Questions("Wood Extension Type")
            End If
            ' The parent is consulted only for questions the window itself did not resolve.
            ' Example: the window's Frame group has "Frame Thickness" but lacks "Wood Extension
            ' Type", and the parent has both. Q2 then comes from the window and Q3 from the
            ' parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' oGroup is scratch space for FindQuestion's group argument. It is shared by both
                ' calls and discarded afterward, so Group1_Frame only ever reflects the window's
                ' own group, even when the parent supplies the question.
                Dim oGroup As QuestionGroup = Nothing
                ' The question field itself is passed to FindQuestion so the lookup can fill it.
                ' The null checks after this block cover the case where the parent also lacks the
                ' question.
                If Q2_Frame_FrameThickness Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", oGroup, Q2_Frame_FrameThickness)
                End If
                If Q3_Frame_WoodExtensionType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Wood Extension Type", oGroup, Q3_Frame_WoodExtensionType)
                End If
            End If
            ' Answers are read only for questions that were resolved. A question found nowhere
            ' leaves its QV string Nothing rather than raising an error.
            If Q2_Frame_FrameThickness IsNot Nothing Then
                QV2_Frame_FrameThicknessAnswer = Q2_Frame_FrameThickness.CurrentAnswerBackendName
            End If
            If Q3_Frame_WoodExtensionType IsNot Nothing Then
                QV3_Frame_WoodExtensionTypeAnswer = Q3_Frame_WoodExtensionType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is assigned first because InitQuestions1 returns immediately while it is
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Resolves the Frame group's "Brickmould or Nail Fin" and "Brickmould Installation" questions,
    ''' with the same window-then-parent lookup as the other holders.
    ''' </summary>
    Private Class WindowInfo_WNAIV113
        Public oWindow As AWindow
        ''' <summary>
        ''' The initializer runs before the constructor body, so this flag is already True when
        ''' InitQuestions1 runs; CF_HasWeldedPVCUnit starts False.
        ''' </summary>
        Public CFNotSet_HasWeldedPVCUnit As Boolean = True
        Public CF_HasWeldedPVCUnit As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Q3_Frame_BrickmouldInstallation As Question
        Public QV3_Frame_BrickmouldInstallationAnswer As String

        ''' <summary>
        ''' Uses the same three-stage resolution as the Frame Thickness holder, with a window-first
        ''' lookup and a parent fallback per question, but with different question names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' If the window lacks a "Frame" group, both questions fall through to the parent
            ' lookup below, and Group1_Frame stays Nothing even when the parent supplies them.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q3_Frame_BrickmouldInstallation = Group1_Frame.Questions("Brickmould Installation")
            End If
            ' Each question is sent to the parent separately. Example: with no local "Brickmould
            ' Installation", only Q3 goes to the parent, and Q2 keeps the window's own question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oGroup, Q2_Frame_BrickmouldorNailFin)
                End If
                If Q3_Frame_BrickmouldInstallation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", oGroup, Q3_Frame_BrickmouldInstallation)
                End If
            End If
            ' Reads the answer once. Later changes to the question's answer are not reflected in
            ' QV2 unless the holder is built again.
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Q3_Frame_BrickmouldInstallation IsNot Nothing Then
                QV3_Frame_BrickmouldInstallationAnswer = Q3_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored before lookup, and the questions are resolved once, here, for the
        ''' life of the holder.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Resolves "Exterior Frame Material" and "PVC Multipurpose moulding" from the Frame group and
    ''' "Frame Options Color" from the Color / Finish group. The next three holders have the same
    ''' fields and lookups and differ only in the name of their CFNotSet_/CF_ pair.
    ''' </summary>
    Private Class WindowInfo_WNAIV533
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True through its initializer, before the constructor body runs; its paired CF_
        ''' value starts False.
        ''' </summary>
        Public CFNotSet_A13I493Cfx As Boolean = True
        Public CF_A13I493Cfx As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_PVCMultipurposemoulding As Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String
        ''' <summary>
        ''' The second group is resolved separately by InitQuestions2, so a missing Frame group does
        ''' not stop the color question from being found.
        ''' </summary>
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_FrameOptionsColor As Question
        Public QV5_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Handles only the Frame group. The Color / Finish question is left to InitQuestions2,
        ''' which the constructor runs afterward.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
            End If
            ' The parent fallback uses the same group and question names as the local lookup. A
            ' question the parent stores under a different name stays unresolved.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup, Q3_Frame_PVCMultipurposemoulding)
                End If
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Follows the same pattern as InitQuestions1 for the single Color / Finish question and
        ''' also returns early when there is no window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group name contains spaces and a slash and must match the window's group name
            ' exactly as written here.
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_FrameOptionsColor = Group4_ColorFinish.Questions("Frame Options Color")
            End If
            ' Example: the window has no "Color / Finish" group but its parent does.
            ' Group4_ColorFinish stays Nothing while Q5 is filled from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q5_ColorFinish_FrameOptionsColor)
                End If
            End If
            ' When neither window resolves the color question, QV5 stays Nothing. Anything reading
            ' it must allow for that.
            If Q5_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV5_ColorFinish_FrameOptionsColorAnswer = Q5_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The two Init methods touch disjoint fields, so their order only decides which group is
        ''' looked up first.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Has the same lookups as the holder above, paired with its own CFNotSet_/CF_ field names.
    ''' </summary>
    Private Class WindowInfo_WNAIV534
        Public oWindow As AWindow
        Public CFNotSet_A13I494Cfx As Boolean = True
        Public CF_A13I494Cfx As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_PVCMultipurposemoulding As Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_FrameOptionsColor As Question
        Public QV5_ColorFinish_FrameOptionsColorAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup, Q3_Frame_PVCMultipurposemoulding)
                End If
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_FrameOptionsColor = Group4_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q5_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q5_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV5_ColorFinish_FrameOptionsColorAnswer = Q5_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Has the same lookups again; only the CFNotSet_/CF_ pair name differs from its siblings.
    ''' </summary>
    Private Class WindowInfo_WNAIV535
        Public oWindow As AWindow
        Public CFNotSet_A13I495Cfx As Boolean = True
        Public CF_A13I495Cfx As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_PVCMultipurposemoulding As Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_FrameOptionsColor As Question
        Public QV5_ColorFinish_FrameOptionsColorAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup, Q3_Frame_PVCMultipurposemoulding)
                End If
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_FrameOptionsColor = Group4_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q5_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q5_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV5_ColorFinish_FrameOptionsColorAnswer = Q5_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Has the same lookups again; only the CFNotSet_/CF_ pair name differs from its siblings.
    ''' </summary>
    Private Class WindowInfo_WNAIV536
        Public oWindow As AWindow
        Public CFNotSet_A13I496Cfx As Boolean = True
        Public CF_A13I496Cfx As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_PVCMultipurposemoulding As Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As String
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_FrameOptionsColor As Question
        Public QV5_ColorFinish_FrameOptionsColorAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q3_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
                If Q3_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup, Q3_Frame_PVCMultipurposemoulding)
                End If
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q3_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV3_Frame_PVCMultipurposemouldingAnswer = Q3_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_FrameOptionsColor = Group4_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q5_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q5_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV5_ColorFinish_FrameOptionsColorAnswer = Q5_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Resolves only the Frame group's "PVC Multipurpose moulding" question and carries six
    ''' CFNotSet_/CF_ pairs, each starting with the flag True and the value False.
    ''' </summary>
    Private Class WindowInfo_WNAIV497
        Public oWindow As AWindow
        ''' <summary>
        ''' Every CFNotSet_ flag in this holder is set by its initializer, so all of them are True
        ''' before InitQuestions1 runs.
        ''' </summary>
        Public CFNotSet_A11I519Cfd As Boolean = True
        Public CF_A11I519Cfd As Boolean
        Public CFNotSet_A11I519Cac As Boolean = True
        Public CF_A11I519Cac As Boolean
        Public CFNotSet_A11I519Csa As Boolean = True
        Public CF_A11I519Csa As Boolean
        Public CFNotSet_A11I519Csl As Boolean = True
        Public CF_A11I519Csl As Boolean
        ''' <summary>
        ''' The hinge-side pairs are separate fields, so both CF_ values can be True or False at the
        ''' same time; nothing here makes them exclusive.
        ''' </summary>
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String

        ''' <summary>
        ''' The single-question form of the same lookup: the window's Frame group first, then the
        ''' parent if the question is still Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A missing Frame group, or a group without this question, both leave the field
            ' Nothing and lead to the parent lookup.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
            End If
            ' FindQuestion is called only when a parent exists and the local lookup failed.
            ' Otherwise Q2 keeps whatever the window gave it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup, Q2_Frame_PVCMultipurposemoulding)
                End If
            End If
            If Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV2_Frame_PVCMultipurposemouldingAnswer = Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored, then the one InitQuestions method resolves and caches the answer.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Resolves four Frame questions and two Unit Type questions. The Q/QV numbers follow one
    ''' sequence across both groups, so Frame holds 2, 5, 6 and 8 and Unit Type holds 4 and 7.
    ''' </summary>
    Private Class WindowInfo_WNAIV493
        Public oWindow As AWindow
        ''' <summary>
        ''' Three CFNotSet_/CF_ pairs, each set by an initializer before the constructor body runs.
        ''' </summary>
        Public CFNotSet_A11I519Cfx As Boolean = True
        Public CF_A11I519Cfx As Boolean
        Public CFNotSet_A11I519Cfd As Boolean = True
        Public CF_A11I519Cfd As Boolean
        Public CFNotSet_A11I519Cf As Boolean = True
        Public CF_A11I519Cf As Boolean
        ''' <summary>
        ''' Frame is looked up first by InitQuestions1, and Unit Type second by InitQuestions2.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_Weatherstrip As Question
        Public QV2_Frame_WeatherstripAnswer As String
        Public Q5_Frame_ExteriorFrameMaterial As Question
        Public QV5_Frame_ExteriorFrameMaterialAnswer As String
        Public Q6_Frame_PVCMultipurposemoulding As Question
        Public QV6_Frame_PVCMultipurposemouldingAnswer As String
        Public Q8_Frame_PolyflexStrip As Question
        Public QV8_Frame_PolyflexStripAnswer As String
        ''' <summary>
        ''' Held separately from Group1_Frame, so a missing Frame group does not block the Unit Type
        ''' questions.
        ''' </summary>
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_DirectSetSideliteOptions As Question
        Public QV4_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q7_UnitType_SwingOrientation As Question
        Public QV7_UnitType_SwingOrientationAnswer As String

        ''' <summary>
        ''' Resolves all four Frame questions from the local group in one pass. Each one still
        ''' missing is then requested from the parent on its own.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
                Q5_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q6_Frame_PVCMultipurposemoulding = Group1_Frame.Questions("PVC Multipurpose moulding")
                Q8_Frame_PolyflexStrip = Group1_Frame.Questions("Polyflex Strip")
            End If
            ' Each of the four questions gets its own null check. Example: if the window's group
            ' has Weatherstrip and Polyflex Strip only, the parent is asked for the Exterior Frame
            ' Material and PVC Multipurpose moulding questions alone.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_Weatherstrip Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", oGroup, Q2_Frame_Weatherstrip)
                End If
                If Q5_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oGroup, Q5_Frame_ExteriorFrameMaterial)
                End If
                If Q6_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", oGroup, Q6_Frame_PVCMultipurposemoulding)
                End If
                If Q8_Frame_PolyflexStrip Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", oGroup, Q8_Frame_PolyflexStrip)
                End If
            End If
            ' All four answer reads are independent, so any mix of found and missing questions
            ' leaves only the missing ones' QV strings Nothing.
            If Q2_Frame_Weatherstrip IsNot Nothing Then
                QV2_Frame_WeatherstripAnswer = Q2_Frame_Weatherstrip.CurrentAnswerBackendName
            End If
            If Q5_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV5_Frame_ExteriorFrameMaterialAnswer = Q5_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q6_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV6_Frame_PVCMultipurposemouldingAnswer = Q6_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Q8_Frame_PolyflexStrip IsNot Nothing Then
                QV8_Frame_PolyflexStripAnswer = Q8_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Handles the Unit Type group the same way InitQuestions1 handles Frame, including the
        ''' early return when there is no window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Fetched by display name. If the group is absent, both Unit Type questions depend on
            ' the parent lookup.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_DirectSetSideliteOptions = Group3_UnitType.Questions("Direct Set Sidelite Options")
                Q7_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
            End If
            ' Example: the window's Unit Type group has Swing Orientation but not Direct Set
            ' Sidelite Options. Only Q4 is requested from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oGroup, Q4_UnitType_DirectSetSideliteOptions)
                End If
                If Q7_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oGroup, Q7_UnitType_SwingOrientation)
                End If
            End If
            If Q4_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV4_UnitType_DirectSetSideliteOptionsAnswer = Q4_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Q7_UnitType_SwingOrientation IsNot Nothing Then
                QV7_UnitType_SwingOrientationAnswer = Q7_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitQuestions1 and InitQuestions2 fill disjoint fields, so either could run first. The
        ''' window must be stored before both.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class
    Partial Private Class WindowInfo_WNAIV498
        ''' <summary>
        ''' The window this holder reads from. The holder's questions are cached in the fields
        ''' below.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' These CF_ fields have no CFNotSet_ partners declared alongside them, and as Booleans
        ''' without initializers they start False.
        ''' </summary>
        Public CF_A11I520Cfd As Boolean
        Public CF_A11I520Cac As Boolean
        Public CF_A11I520Csa As Boolean
        Public CF_A11I520Csl As Boolean
        Public CF_IsHingedOnLeftSL As Boolean
        Public CF_IsHingedOnRightSL As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
    End Class
End Class
