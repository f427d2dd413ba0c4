' Each nested private class takes one AWindow and copies selected facts from it into public
' fields: answers to named questions, a dimension value, the product type, the base product type
' or the series ID. A constructor stores the window first and then calls its Init routines in a
' fixed order. Each Init routine returns at once when the window is Nothing, so the fields keep
' their defaults. Question lookups first search the window's own named QuestionGroup, then ask
' ParentWindow.FindQuestion for any question still missing. Only after both searches do they copy
' each found question's CurrentAnswerBackendName into a string field.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInfo Structures"

    ''' <summary>
    ''' Holds three Frame questions (Frame Thickness, Jamb Width, Base Jamb Depth) and the Frame
    ''' Height dimension. The constructor runs the question lookup before the dimension lookup.
    ''' Neither routine reads fields the other sets, so swapping them would not change any result.
    ''' </summary>
    Private Class WindowInfo_WNPC19

        ''' <summary>
        ''' Every Init routine reads this window. If it is Nothing, question and group fields stay
        ''' Nothing, answer strings stay Nothing and DV3_FrameHeightValue stays -1.
        ''' </summary>
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_FrameThickness As Question
        ''' <summary>
        ''' Holds the backend name of the current answer, not the Question object. It stays Nothing
        ''' when neither this window nor its parent window yields the question.
        ''' </summary>
        Public QV2_Frame_FrameThicknessAnswer As String
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q5_Frame_BaseJambDepth As Question
        Public QV5_Frame_BaseJambDepthAnswer As String

        Public D3_FrameHeightFree As Dimension
        ''' <summary>
        ''' Starts at -1 and is overwritten only when FindDimension leaves D3_FrameHeightFree
        ''' non-Nothing. A window without a Frame Height dimension therefore reports -1.
        ''' </summary>
        Public DV3_FrameHeightValue As Single = -1S

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' This guard appears in every Init routine because the constructor calls them even
            ' when it was passed Nothing.
            If oWindow Is Nothing Then
                Return
            End If

            ' Looks up the group by its display name. The next check treats a Nothing group as
            ' absent, so the question fields are left unset instead of being read from a missing
            ' group.
            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Not Group1_Frame Is Nothing Then
                Q2_Frame_FrameThickness = Group1_Frame.Questions("Frame Thickness")
                Q4_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q5_Frame_BaseJambDepth = Group1_Frame.Questions("Base Jamb Depth")
            End If

            ' Runs the parent fallback for each question still Nothing after the local search,
            ' whether the group or the question itself was absent. The field is passed to
            ' FindQuestion so the lookup can fill it in place.
            If Not oWindow.ParentWindow Is Nothing Then
                ' One oParentQG is shared by all FindQuestion calls in this block. The code only
                ' uses it as a slot for the group argument and never reads it afterwards.
                Dim oParentQG As QuestionGroup = Nothing
                ' Each fallback is guarded by its own Is Nothing test, so a question found on this
                ' window is never replaced by the parent's question of the same name.
                If Q2_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", oParentQG, Q2_Frame_FrameThickness)
                If Q4_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oParentQG, Q4_Frame_JambWidth)
                If Q5_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oParentQG, Q5_Frame_BaseJambDepth)
            End If

            ' Answers are copied only after both the local and the parent search. A question found
            ' only on the parent still gives its current answer here.
            If Not Q2_Frame_FrameThickness Is Nothing Then
                QV2_Frame_FrameThicknessAnswer = Q2_Frame_FrameThickness.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_JambWidth Is Nothing Then
                QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q5_Frame_BaseJambDepth Is Nothing Then
                QV5_Frame_BaseJambDepthAnswer = Q5_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            ' Fills D3_FrameHeightFree by name. The following check handles the case where no
            ' dimension with that name is found.
            oWindow.FindDimension("Frame Height", D3_FrameHeightFree)

            If Not D3_FrameHeightFree Is Nothing Then
                DV3_FrameHeightValue = D3_FrameHeightFree.Value
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Assigned before the Init calls because each one reads oWindow. Calling them first
            ' would make every routine return at its guard and leave all fields at their defaults.
            Me.oWindow = oWindow

            InitQuestions1()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Holds Swing Orientation from the Unit Type group and Hinge Type from the Hardware group,
    ''' each looked up by its own Init routine. It also declares four CFNotSet/CF boolean pairs that
    ''' the constructor does not touch.
    ''' </summary>
    Private Class WindowInfo_WNPC22

        Public oWindow As AWindow

        ''' <summary>
        ''' Each pair starts with the NotSet flag True and the value False. No code in this class
        ''' changes either one, so any other value has to be assigned from outside through these
        ''' public fields.
        ''' </summary>
        Public CFNotSet_AcI621Clt As Boolean = True
        Public CF_AcI621Clt As Boolean
        Public CFNotSet_AcI621Crt As Boolean = True
        Public CF_AcI621Crt As Boolean
        Public CFNotSet_AcI532Cwhng As Boolean = True
        Public CF_AcI532Cwhng As Boolean
        Public CFNotSet_AcI532Chngw As Boolean = True
        Public CF_AcI532Chngw As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SwingOrientation As Question
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_HingeType As Question
        Public QV4_Hardware_HingeTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' The group name must match the window's question group exactly. A different spelling
            ' takes the parent fallback path, or leaves the answer Nothing.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                ' The parent search uses the same group and question names as the local search, so
                ' the parent must expose the question under the same group name.
                If Q2_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oParentQG, Q2_UnitType_SwingOrientation)
            End If

            If Not Q2_UnitType_SwingOrientation Is Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' Repeats the local-then-parent pattern for the Hardware group. InitQuestions1 and
            ' InitQuestions2 share no fields, so their order in the constructor does not affect
            ' the results.
            Group3_Hardware = oWindow.QuestionGroups("Hardware")

            If Not Group3_Hardware Is Nothing Then
                Q4_Hardware_HingeType = Group3_Hardware.Questions("Hinge Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q4_Hardware_HingeType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", oParentQG, Q4_Hardware_HingeType)
            End If

            If Not Q4_Hardware_HingeType Is Nothing Then
                QV4_Hardware_HingeTypeAnswer = Q4_Hardware_HingeType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Both routines run even if the first finds nothing; a missing Unit Type group does
            ' not stop the Hinge Type lookup.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the glass moulding answers for the door panel and the sidelite panel groups. These
    ''' come from two separate Init routines, plus one CFNotSet/CF pair.
    ''' </summary>
    Private Class WindowInfo_WNPC28

        Public oWindow As AWindow

        ''' <summary>
        ''' Starts as NotSet True and value False. This class never assigns either field after
        ''' construction.
        ''' </summary>
        Public CFNotSet_IsGlassMouldingIncluded As Boolean = True
        Public CF_IsGlassMouldingIncluded As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                ' The door panel question is searched on the parent only when the local Door Panel
                ' group did not supply it.
                If Q2_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", oParentQG, Q2_DoorPanel_GlassMoulding)
            End If

            If Not Q2_DoorPanel_GlassMoulding Is Nothing Then
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")

            If Not Group3_SidelitePanel Is Nothing Then
                ' Within the Sidelite Panel group the question name repeats the word Sidelite.
                ' Both the local lookup and the parent lookup use that full string.
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", oParentQG, Q4_SidelitePanel_SideliteGlassMoulding)
            End If

            If Not Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds Sill Type from the Frame group, and Slab Material plus Fiberglass Door Texture from
    ''' the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNPC29

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_SlabMaterial As Question
        Public QV4_UnitType_SlabMaterialAnswer As String
        Public Q5_UnitType_FiberglassDoorTexture As Question
        Public QV5_UnitType_FiberglassDoorTextureAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oParentQG, Q2_Frame_SillType)
            End If

            If Not Q2_Frame_SillType Is Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group3_UnitType Is Nothing Then
                ' Both Unit Type questions are read from the same group object. If the group
                ' exists but lacks one question, only that question falls through to the parent
                ' search.
                Q4_UnitType_SlabMaterial = Group3_UnitType.Questions("Slab Material")
                Q5_UnitType_FiberglassDoorTexture = Group3_UnitType.Questions("Fiberglass Door Texture")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                ' These two fallbacks run independently. For example, a local Slab Material with
                ' no local Texture leads to one parent call, only for the texture.
                If Q4_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oParentQG, Q4_UnitType_SlabMaterial)
                If Q5_UnitType_FiberglassDoorTexture Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", oParentQG, Q5_UnitType_FiberglassDoorTexture)
            End If

            If Not Q4_UnitType_SlabMaterial Is Nothing Then
                QV4_UnitType_SlabMaterialAnswer = Q4_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q5_UnitType_FiberglassDoorTexture Is Nothing Then
                QV5_UnitType_FiberglassDoorTextureAnswer = Q5_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the Frame group's Sill Type answer, using the same local-then-parent search as
    ''' WindowInfo_WNPC29.
    ''' </summary>
    Private Class WindowInfo_WNPV15

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oParentQG, Q2_Frame_SillType)
            End If

            If Not Q2_Frame_SillType Is Nothing Then
                ' Left Nothing when the Sill Type question cannot be found on either window.
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window's ProductType, with no question or dimension lookups.
    ''' </summary>
    Private Class WindowInfo_WNPV604

        Public oWindow As AWindow

        ''' <summary>
        ''' Initialised to Nothing, which gives the type's default value. It keeps that default when
        ''' the constructor receives no window.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window's SeriesID.
    ''' </summary>
    Private Class WindowInfo_WNPV607

        Public oWindow As AWindow

        ''' <summary>
        ''' Stays 0, the Integer default, when oWindow is Nothing, because InitOtherFields returns
        ''' before the assignment.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Copies SeriesID in the same way as WindowInfo_WNPV607 and keeps 0 when there is no window.
    ''' </summary>
    Private Class WindowInfo_WNPV598

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Stores the window and declares three CFNotSet/CF pairs. It has no Init routines, so nothing
    ''' is read from the window when it is constructed.
    ''' </summary>
    Private Class WindowInfo_WNPV600

        Public oWindow As AWindow

        ''' <summary>
        ''' Every NotSet flag starts True and every value False. This class sets none of them after
        ''' construction.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_isQuestVisibleGlassGlassPurchasing As Boolean = True
        Public CF_isQuestVisibleGlassGlassPurchasing As Boolean

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Only the reference is stored. Any question or property reads on this window must be
            ' done by whoever uses the object.
            Me.oWindow = oWindow

        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window's ProductType, copied in the same way as WindowInfo_WNPV604.
    ''' </summary>
    Private Class WindowInfo_WNPV601

        Public oWindow As AWindow

        Public iPType As ProductTypes = Nothing

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window's SeriesID, which stays 0 without a window.
    ''' </summary>
    Private Class WindowInfo_WNPV591

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Combines the window's BaseProductType with three Screen questions and one Hardware question.
    ''' The constructor fills them in the order other fields, Screen, Hardware.
    ''' </summary>
    Private Class WindowInfo_WNPV592

        Public oWindow As AWindow

        ''' <summary>
        ''' Reads BaseProductType rather than ProductType. It keeps its default value when the
        ''' window is Nothing.
        ''' </summary>
        Public iBasePType As ProductTypes = Nothing
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_LumaScreenConfiguration As Question
        Public QV2_Screen_LumaScreenConfigurationAnswer As String
        Public Q5_Screen_LumaPanelSetup As Question
        Public QV5_Screen_LumaPanelSetupAnswer As String
        Public Q6_Screen_ScreenSide As Question
        Public QV6_Screen_ScreenSideAnswer As String
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_ReinforcedMeetingSash As Question
        Public QV4_Hardware_ReinforcedMeetingSashAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Screen = oWindow.QuestionGroups("Screen")

            If Not Group1_Screen Is Nothing Then
                ' All three Screen questions come from one group lookup. Each one is then checked
                ' on its own, so a partial local match sends only the missing questions to the
                ' parent.
                Q2_Screen_LumaScreenConfiguration = Group1_Screen.Questions("Luma Screen Configuration")
                Q5_Screen_LumaPanelSetup = Group1_Screen.Questions("Luma Panel Setup")
                Q6_Screen_ScreenSide = Group1_Screen.Questions("Screen Side")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                ' Each Screen question gets its own guarded parent call. Zero to three
                ' FindQuestion calls can run, depending on how many questions were found locally.
                If Q2_Screen_LumaScreenConfiguration Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", oParentQG, Q2_Screen_LumaScreenConfiguration)
                If Q5_Screen_LumaPanelSetup Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", oParentQG, Q5_Screen_LumaPanelSetup)
                If Q6_Screen_ScreenSide Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", oParentQG, Q6_Screen_ScreenSide)
            End If

            If Not Q2_Screen_LumaScreenConfiguration Is Nothing Then
                QV2_Screen_LumaScreenConfigurationAnswer = Q2_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
            End If
            If Not Q5_Screen_LumaPanelSetup Is Nothing Then
                QV5_Screen_LumaPanelSetupAnswer = Q5_Screen_LumaPanelSetup.CurrentAnswerBackendName
            End If
            If Not Q6_Screen_ScreenSide Is Nothing Then
                QV6_Screen_ScreenSideAnswer = Q6_Screen_ScreenSide.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' The Hardware group is looked up separately from the Screen group, so a missing
            ' Screen group does not affect the Reinforced Meeting Sash lookup.
            Group3_Hardware = oWindow.QuestionGroups("Hardware")

            If Not Group3_Hardware Is Nothing Then
                Q4_Hardware_ReinforcedMeetingSash = Group3_Hardware.Questions("Reinforced Meeting Sash")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q4_Hardware_ReinforcedMeetingSash Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", oParentQG, Q4_Hardware_ReinforcedMeetingSash)
            End If

            If Not Q4_Hardware_ReinforcedMeetingSash Is Nothing Then
                QV4_Hardware_ReinforcedMeetingSashAnswer = Q4_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' InitOtherFields runs first, but neither question routine reads iBasePType, so the
            ' order does not change any field.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the Frame group's Complete Door answer, using the local-then-parent search.
    ''' </summary>
    Private Class WindowInfo_WNPV593

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CompleteDoor As Question
        Public QV2_Frame_CompleteDoorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Not Group1_Frame Is Nothing Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q2_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oParentQG, Q2_Frame_CompleteDoor)
            End If

            If Not Q2_Frame_CompleteDoor Is Nothing Then
                ' Copied only when the question was found. Otherwise it stays Nothing.
                QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window's SeriesID together with the Frame group's Jamb Width and Other Jamb
    ''' Extension Width answers.
    ''' </summary>
    Private Class WindowInfo_WNPV577

        Public oWindow As AWindow

        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                ' Both Frame questions come from the same group object. Any one still Nothing
                ' afterwards is searched for on the parent window separately.
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oParentQG, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oParentQG, Q3_Frame_OtherJambExtensionWidth)
            End If

            If Not Q2_Frame_JambWidth Is Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' SeriesID is copied before the Frame questions, but the question lookup does not
            ' depend on it.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window's BaseProductType and the Unit Type group's exterior-view operating panel
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNPV571

        Public oWindow As AWindow

        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not Group1_UnitType Is Nothing Then
                ' The question name includes the text in parentheses. Both the local lookup and
                ' the parent lookup must use this exact string to find it.
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oParentQG, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            ' Both routines start with their own oWindow guard. With no window, iBasePType keeps
            ' its default and the answer stays Nothing.
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPV555

        ''' <summary>
        ''' InitQuestions1 reads this field, so it must be assigned before that routine runs. If it
        ''' is Nothing, the routine returns and every question, group and answer field stays
        ''' Nothing.
        ''' </summary>
        Public oWindow As AWindow

        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SidelitePrestigeMouldingInstallation As Question
        Public QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer As String
        Public Q6_SidelitePanel_SteelSideliteStyle As Question
        Public QV6_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_PrestigeMouldingInstallation As Question
        Public QV4_DoorPanel_PrestigeMouldingInstallationAnswer As String
        Public Q5_DoorPanel_SteelSlabStyle As Question
        Public QV5_DoorPanel_SteelSlabStyleAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' Sidelite Panel is searched first on the window itself. Both sidelite questions are
            ' then taken from this group when it exists.
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")

            If Not Group1_SidelitePanel Is Nothing Then
                Q2_SidelitePanel_SidelitePrestigeMouldingInstallation = Group1_SidelitePanel.Questions("Sidelite Prestige Moulding Installation")
                ' The question fields are numbered Q2 and Q6 but are grouped here by panel group.
                ' The Door Panel fields Q4 and Q5 are declared but are not filled by
                ' InitQuestions1.
                Q6_SidelitePanel_SteelSideliteStyle = Group1_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oParentQG As QuestionGroup = Nothing
                ' Each sidelite question falls back to the parent only when it is still Nothing
                ' after the local search. The parent is asked using the same group and question
                ' names.
                If Q2_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Installation", oParentQG, Q2_SidelitePanel_SidelitePrestigeMouldingInstallation)
                If Q6_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oParentQG, Q6_SidelitePanel_SteelSideliteStyle)
            End If

            ' Answers are copied only after both searches, so an answer found on the parent window
            ' is kept just like a local one.
            If Not Q2_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing Then
                QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer = Q2_SidelitePanel_SidelitePrestigeMouldingInstallation.CurrentAnswerBackendName
            End If
            If Not Q6_SidelitePanel_SteelSideliteStyle Is Nothing Then
                QV6_SidelitePanel_SteelSideliteStyleAnswer = Q6_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub

    End Class

#End Region

End Class
