' Snapshots a window's configuration into plain public fields for bill-of-materials code, using
' private helper classes nested in the generated script class. Each helper's constructor stores
' the window first and then runs its init steps in a fixed order. Every step shown returns at once
' when the window is Nothing, which leaves the field defaults in place. A question is looked up by
' group and question text in the window's own question groups. Only the questions still missing
' are then searched on the parent window, and afterwards their current backend answer names are
' copied. One helper also answers, once per instance, whether any window in the same window group
' has a given base product type.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "class WindowInfo_WNAIV940 (used to extract window IDB answers in an easy-to-use state)"
    Private Partial Class WindowInfo_WNAIV940

        ''' <summary>
        ''' Defaults to -1, the same marker the two dimension values below keep when no dimension is
        ''' found.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1

        ''' <summary>
        ''' The window is stored before any init step because each step reads oWindow. The dimension
        ''' step runs last, after the other fields and the three question blocks. When the window is
        ''' Nothing, InitDimensions leaves -1 in both dimension values.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1() : InitQuestions2() : InitQuestions3()
            InitDimensions()
        End Sub

        ''' <summary>
        ''' Stays -1 when the window is Nothing or has no "Call Height" dimension. A found dimension
        ''' overwrites it with its Value.
        ''' </summary>
        Public DV8_CallHeightValue As Single = -1

        ''' <summary>
        ''' Follows the same -1 rule as DV8_CallHeightValue, for the "Call Width" dimension.
        ''' </summary>
        Public DV10_CallWidthValue As Single = -1

        ''' <summary>
        ''' Copies the two call dimensions into Single fields. Each dimension field is passed to
        ''' FindDimension and tested for Nothing afterward, so a lookup that finds nothing leaves
        ''' the matching value at -1. For example, a window with a "Call Width" of 30 but no "Call
        ''' Height" ends with DV8_CallHeightValue = -1 and DV10_CallWidthValue = 30.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Return

            ' The dimension object stays in D8_CallHeightFree as well as having its value copied,
            ' so later code can reach either one.
            oWindow.FindDimension("Call Height", D8_CallHeightFree)
            If D8_CallHeightFree IsNot Nothing Then DV8_CallHeightValue = D8_CallHeightFree.Value

            oWindow.FindDimension("Call Width", D10_CallWidthFree)
            If D10_CallWidthFree IsNot Nothing Then DV10_CallWidthValue = D10_CallWidthFree.Value

        End Sub

        ''' <summary>
        ''' Memoized: AU14 runs on the first call only, and its stored result comes back on every
        ''' later call, even if the windows in the group change afterward. m_bRan_AU14 and
        ''' m_bResult_AU14 work as a pair. Setting the result back to False while the ran flag stays
        ''' True returns False without a recheck.
        ''' </summary>
        Public Function AU14_EQ_iBasePType() As Boolean
            If m_bRan_AU14 = False Then
                m_bResult_AU14 = AU14()
                m_bRan_AU14 = True
            End If
            Return m_bResult_AU14
        End Function

        ''' <summary>
        ''' Scans the windows from GetAllUnits and stops at the first whose BaseProductType is
        ''' BayWindow. With units [FixedSash, BayWindow], it returns True on the second unit. A list
        ''' with no windows returns False.
        ''' </summary>
        Private Function AU14() As Boolean
            For Each oParentXOXWindowInSeries As AWindow In Me.GetAllUnits()
                If oParentXOXWindowInSeries.BaseProductType = ProductTypes.BayWindow Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Uses the same once-only caching as AU14_EQ_iBasePType but with its own flag pair, so
        ''' each of the four checks is computed and cached on its own.
        ''' </summary>
        Public Function AU15_EQ_iBasePType() As Boolean
            If m_bRan_AU15 = False Then
                m_bResult_AU15 = AU15()
                m_bRan_AU15 = True
            End If
            Return m_bResult_AU15
        End Function

        ''' <summary>
        ''' Returns True as soon as any unit in the group has base type FixedSash. With units
        ''' [FixedSash, BayWindow], both this check and AU14 return True, because the checks do not
        ''' exclude each other.
        ''' </summary>
        Private Function AU15() As Boolean
            For Each oParentXOXWindowInSeries As AWindow In Me.GetAllUnits()
                If oParentXOXWindowInSeries.BaseProductType = ProductTypes.FixedSash Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Caches AU16 on first use, like the other AU wrappers.
        ''' </summary>
        Public Function AU16_EQ_iBasePType() As Boolean
            If m_bRan_AU16 = False Then
                m_bResult_AU16 = AU16()
                m_bRan_AU16 = True
            End If
            Return m_bResult_AU16
        End Function

        ''' <summary>
        ''' Returns True when any unit in the group has base type OpeningSash, and False otherwise,
        ''' including when the unit list holds no windows.
        ''' </summary>
        Private Function AU16() As Boolean
            For Each oParentXOXWindowInSeries As AWindow In Me.GetAllUnits()
                If oParentXOXWindowInSeries.BaseProductType = ProductTypes.OpeningSash Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Caches AU17 on first use, like the other AU wrappers.
        ''' </summary>
        Public Function AU17_EQ_iBasePType() As Boolean
            If m_bRan_AU17 = False Then
                m_bResult_AU17 = AU17()
                m_bRan_AU17 = True
            End If
            Return m_bResult_AU17
        End Function

        ''' <summary>
        ''' Returns True when any unit in the group has base type Replacement. The loop walks the
        ''' same cached list as the other three checks.
        ''' </summary>
        Private Function AU17() As Boolean
            For Each oParentXOXWindowInSeries As AWindow In Me.GetAllUnits()
                If oParentXOXWindowInSeries.BaseProductType = ProductTypes.Replacement Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds the unit list on the first call and caches it in m_lAllUnits, so all four AU
        ''' checks share one list. If the window, its window set or the set's window group is
        ''' missing, a new WindowList(0) is cached instead. After that, attaching the window to a
        ''' group does not change what this returns.
        ''' </summary>
        Public Overloads Function GetAllUnits() As WindowList
            If m_lAllUnits Is Nothing Then
                ' OrElse short-circuits, so each parent is read only after the one before it is
                ' known to exist. Without that, a missing window set would throw before the group
                ' is checked.
                If oWindow Is Nothing OrElse oWindow.ParentWindowset Is Nothing OrElse oWindow.ParentWindowset.ParentWindowGroup Is Nothing Then
                    ' A list is cached instead of Nothing, so the For Each loops in the AU checks
                    ' never need a null test.
                    m_lAllUnits = New WindowList(0)
                Else
                    m_lAllUnits = oWindow.ParentWindowset.ParentWindowGroup.GetAllWindows
                End If
            End If
            Return m_lAllUnits
        End Function

    End Class
#End Region

#Region "class WindowInfo_WNAIV998 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Keeps only the window and its product type; this helper has no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV998
        Public oWindow As AWindow

        ''' <summary>
        ''' Nothing here means the enum's zero value, and it stays when the window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        ''' <summary>
        ''' oWindow has to be set before InitOtherFields runs, because that step returns early on
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' Reads ProductType only; the helpers further down read BaseProductType as a separate
            ' value.
            iPType = oWindow.ProductType
        End Sub

    End Class
#End Region

#Region "class WindowInfo_WNAIV1125 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Reads two "Unit Type" answers for a window, or from its parent window when the window itself
    ''' lacks them.
    ''' </summary>
    Private Class WindowInfo_WNAIV1125
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Each question field has an answer string beside it. The string stays Nothing when the
        ''' question is found in neither the window nor its parent window.
        ''' </summary>
        Public Q2_UnitType_ShowAdditionalOptionsInternalOnly As Question, QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Q3_UnitType_RepairReship As Question, QV3_UnitType_RepairReshipAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        ''' <summary>
        ''' Looks questions up in two stages. First it checks the window's own "Unit Type" group by
        ''' question text, then it calls FindQuestion on the parent window for each question still
        ''' Nothing. Answers are copied last, so a question found by either route gets its value.
        ''' Example: if the window has no "Unit Type" group but the parent has "Repair Reship", Q3
        ''' comes from the parent and QV3 holds its backend answer name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                ' The key has two spaces before "(Internal Only)", and the parent lookup below
                ' uses the same text. The two literals have to stay identical for both stages to
                ' look for the same question.
                Q2_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
                Q3_UnitType_RepairReship = Group1_UnitType.Questions("Repair Reship")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' oContainerGroup is shared by both FindQuestion calls in this block and is not
                ' read afterward here.
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q2_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oContainerGroup, Q2_UnitType_ShowAdditionalOptionsInternalOnly)
                If Q3_UnitType_RepairReship Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Repair Reship", oContainerGroup, Q3_UnitType_RepairReship)
            End If

            ' The answer is taken once, at construction, so a later change to it is not seen by
            ' this instance.
            If Q2_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then QV2_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q2_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            If Q3_UnitType_RepairReship IsNot Nothing Then QV3_UnitType_RepairReshipAnswer = Q3_UnitType_RepairReship.CurrentAnswerBackendName

        End Sub

    End Class
#End Region

#Region "class WindowInfo_WNAIV413 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Snapshots the branding, venting, door glass, glazing method and jamb width answers for a
    ''' window. The constructor runs the three question blocks in group order.
    ''' </summary>
    Private Class WindowInfo_WNAIV413
        Public oWindow As AWindow

        ''' <summary>
        ''' Starts True, while CF_IsSlabCallWidth30 keeps the Boolean default of False. The 32 and
        ''' 34 pairs below follow the same pattern.
        ''' </summary>
        Public CFNotSet_IsSlabCallWidth30 As Boolean = True
        Public CF_IsSlabCallWidth30 As Boolean

        Public CFNotSet_IsSlabCallWidth32 As Boolean = True
        Public CF_IsSlabCallWidth32 As Boolean

        Public CFNotSet_IsSlabCallWidth34 As Boolean = True
        Public CF_IsSlabCallWidth34 As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question, QV2_UnitType_ProductBrandingAnswer As String
        Public Q7_UnitType_OperationVenting As Question, QV7_UnitType_OperationVentingAnswer As String

        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_DoorGlassFamily As Question, QV4_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q8_DoorPanel_StandardGlazingMethod As Question, QV8_DoorPanel_StandardGlazingMethodAnswer As String

        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_JambWidth As Question, QV6_Frame_JambWidthAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1() : InitQuestions2() : InitQuestions3()
        End Sub

        ''' <summary>
        ''' Fills the two "Unit Type" questions with the same two-stage lookup: first the window's
        ''' own group, then the parent window for whichever question is still missing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
                Q7_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oContainerGroup, Q2_UnitType_ProductBranding)
                If Q7_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oContainerGroup, Q7_UnitType_OperationVenting)
            End If

            If Q2_UnitType_ProductBranding IsNot Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            If Q7_UnitType_OperationVenting IsNot Nothing Then QV7_UnitType_OperationVentingAnswer = Q7_UnitType_OperationVenting.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' A window with no "Door Panel" group and no parent window leaves both door answers
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then
                Q4_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions("Door Glass Family")
                Q8_DoorPanel_StandardGlazingMethod = Group3_DoorPanel.Questions("Standard Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q4_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oContainerGroup, Q4_DoorPanel_DoorGlassFamily)
                If Q8_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oContainerGroup, Q8_DoorPanel_StandardGlazingMethod)
            End If

            If Q4_DoorPanel_DoorGlassFamily IsNot Nothing Then QV4_DoorPanel_DoorGlassFamilyAnswer = Q4_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Q8_DoorPanel_StandardGlazingMethod IsNot Nothing Then QV8_DoorPanel_StandardGlazingMethodAnswer = Q8_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Looks up only "Jamb Width" from the "Frame" group, falling back to the parent window
        ''' when needed.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            Group5_Frame = oWindow.QuestionGroups("Frame")
            If Group5_Frame IsNot Nothing Then
                Q6_Frame_JambWidth = Group5_Frame.Questions("Jamb Width")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q6_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oContainerGroup, Q6_Frame_JambWidth)
            End If

            If Q6_Frame_JambWidth IsNot Nothing Then QV6_Frame_JambWidthAnswer = Q6_Frame_JambWidth.CurrentAnswerBackendName

        End Sub

    End Class
#End Region

#Region "class WindowInfo_WNAIV492 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Extends the WNAIV413 field set with a width-36 flag pair, a "Standard Glazing Type" question
    ''' and four more "Frame" questions. The init order and the lookup rules are the same.
    ''' </summary>
    Private Class WindowInfo_WNAIV492
        Public oWindow As AWindow

        Public CFNotSet_IsSlabCallWidth30 As Boolean = True
        Public CF_IsSlabCallWidth30 As Boolean

        Public CFNotSet_IsSlabCallWidth32 As Boolean = True
        Public CF_IsSlabCallWidth32 As Boolean

        Public CFNotSet_IsSlabCallWidth34 As Boolean = True
        Public CF_IsSlabCallWidth34 As Boolean

        ''' <summary>
        ''' Uses the same pairing as the flags above: NotSet starts True and the value starts False.
        ''' </summary>
        Public CFNotSet_IsSlabCallWidth36 As Boolean = True
        Public CF_IsSlabCallWidth36 As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question, QV2_UnitType_ProductBrandingAnswer As String
        Public Q7_UnitType_OperationVenting As Question, QV7_UnitType_OperationVentingAnswer As String

        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_DoorGlassFamily As Question, QV4_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q8_DoorPanel_StandardGlazingMethod As Question, QV8_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q9_DoorPanel_StandardGlazingType As Question, QV9_DoorPanel_StandardGlazingTypeAnswer As String

        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_JambWidth As Question, QV6_Frame_JambWidthAnswer As String
        Public Q10_Frame_FrameThickness As Question, QV10_Frame_FrameThicknessAnswer As String
        Public Q11_Frame_ExteriorFrameMaterial As Question, QV11_Frame_ExteriorFrameMaterialAnswer As String
        Public Q12_Frame_BrickmouldorNailFin As Question, QV12_Frame_BrickmouldorNailFinAnswer As String
        Public Q13_Frame_SillDepth As Question, QV13_Frame_SillDepthAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1() : InitQuestions2() : InitQuestions3()
        End Sub

        ''' <summary>
        ''' Fills the "Unit Type" questions in two stages, own group first and then the parent
        ''' window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
                Q7_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oContainerGroup, Q2_UnitType_ProductBranding)
                If Q7_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oContainerGroup, Q7_UnitType_OperationVenting)
            End If

            If Q2_UnitType_ProductBranding IsNot Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            If Q7_UnitType_OperationVenting IsNot Nothing Then QV7_UnitType_OperationVentingAnswer = Q7_UnitType_OperationVenting.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Handles three "Door Panel" questions. Each one falls back to the parent on its own, so
        ''' "Standard Glazing Type" can come from the parent while the other two come from the
        ''' window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then
                Q4_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions("Door Glass Family")
                Q8_DoorPanel_StandardGlazingMethod = Group3_DoorPanel.Questions("Standard Glazing Method")
                Q9_DoorPanel_StandardGlazingType = Group3_DoorPanel.Questions("Standard Glazing Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q4_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oContainerGroup, Q4_DoorPanel_DoorGlassFamily)
                If Q8_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oContainerGroup, Q8_DoorPanel_StandardGlazingMethod)
                If Q9_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oContainerGroup, Q9_DoorPanel_StandardGlazingType)
            End If

            If Q4_DoorPanel_DoorGlassFamily IsNot Nothing Then QV4_DoorPanel_DoorGlassFamilyAnswer = Q4_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Q8_DoorPanel_StandardGlazingMethod IsNot Nothing Then QV8_DoorPanel_StandardGlazingMethodAnswer = Q8_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            If Q9_DoorPanel_StandardGlazingType IsNot Nothing Then QV9_DoorPanel_StandardGlazingTypeAnswer = Q9_DoorPanel_StandardGlazingType.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Handles five "Frame" questions. Each one is searched on the parent independently, so a
        ''' mix of window and parent sources is possible.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            Group5_Frame = oWindow.QuestionGroups("Frame")
            If Group5_Frame IsNot Nothing Then
                Q6_Frame_JambWidth = Group5_Frame.Questions("Jamb Width")
                Q10_Frame_FrameThickness = Group5_Frame.Questions("Frame Thickness")
                Q11_Frame_ExteriorFrameMaterial = Group5_Frame.Questions("Exterior Frame Material")
                Q12_Frame_BrickmouldorNailFin = Group5_Frame.Questions("Brickmould or Nail Fin")
                Q13_Frame_SillDepth = Group5_Frame.Questions("Sill Depth")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q6_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oContainerGroup, Q6_Frame_JambWidth)
                If Q10_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", oContainerGroup, Q10_Frame_FrameThickness)
                If Q11_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oContainerGroup, Q11_Frame_ExteriorFrameMaterial)
                If Q12_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oContainerGroup, Q12_Frame_BrickmouldorNailFin)
                If Q13_Frame_SillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", oContainerGroup, Q13_Frame_SillDepth)
            End If

            ' Answers are copied whichever route found the question, and a question found by
            ' neither route leaves its answer Nothing.
            If Q6_Frame_JambWidth IsNot Nothing Then QV6_Frame_JambWidthAnswer = Q6_Frame_JambWidth.CurrentAnswerBackendName
            If Q10_Frame_FrameThickness IsNot Nothing Then QV10_Frame_FrameThicknessAnswer = Q10_Frame_FrameThickness.CurrentAnswerBackendName
            If Q11_Frame_ExteriorFrameMaterial IsNot Nothing Then QV11_Frame_ExteriorFrameMaterialAnswer = Q11_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            If Q12_Frame_BrickmouldorNailFin IsNot Nothing Then QV12_Frame_BrickmouldorNailFinAnswer = Q12_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            If Q13_Frame_SillDepth IsNot Nothing Then QV13_Frame_SillDepthAnswer = Q13_Frame_SillDepth.CurrentAnswerBackendName

        End Sub

    End Class
#End Region

#Region "class WindowInfo_WNAIV821 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Stores the window's series ID, product type, base product type and the "Operating Panel
    ''' (Exterior View)" answer. Other fields are set first, then the question.
    ''' </summary>
    Private Class WindowInfo_WNAIV821
        Public oWindow As AWindow

        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields returns before this
        ''' assignment.
        ''' </summary>
        Public iSeriesID As Integer

        Public iPType As ProductTypes = Nothing
        Public iBasePType As ProductTypes = Nothing

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question, QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Keeps ProductType and BaseProductType side by side, so callers can test either one
        ''' without going back to the window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iSeriesID = oWindow.SeriesID

            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Finds the one question in the window's own "Unit Type" group, and otherwise on the
        ''' parent window, then copies its answer.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oContainerGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

        End Sub

    End Class
#End Region

#Region "class WindowInfo_WNAIV819 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Holds the same fields and steps as WNAIV821, except that it has no series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV819
        Public oWindow As AWindow

        Public iPType As ProductTypes = Nothing
        Public iBasePType As ProductTypes = Nothing

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question, QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Both types stay at the enum's zero value when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Uses the same own-group-then-parent lookup for "Operating Panel (Exterior View)".
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oContainerGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

        End Sub

    End Class
#End Region

#Region "class WindowInfo_WNAIV820 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Has the same fields and init steps as WNAIV819.
    ''' </summary>
    Private Class WindowInfo_WNAIV820
        Public oWindow As AWindow

        Public iPType As ProductTypes = Nothing
        Public iBasePType As ProductTypes = Nothing

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question, QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Both types stay at the enum's zero value when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Uses the same own-group-then-parent lookup for "Operating Panel (Exterior View)".
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oContainerGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oContainerGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

        End Sub

    End Class
#End Region

#Region "class WindowInfo_WNAIV823 (used to extract window IDB answers in an easy-to-use state)"
    ''' <summary>
    ''' Holds the window and two flag pairs. The constructor only stores the window and performs no
    ''' lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV823
        Public oWindow As AWindow

        ''' <summary>
        ''' Each pair starts with NotSet = True and the value False.
        ''' </summary>
        Public CFNotSet_AcI819Cms As Boolean = True
        Public CF_AcI819Cms As Boolean
        Public CFNotSet_AcI820Cms As Boolean = True
        Public CF_AcI820Cms As Boolean

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

        End Sub

    End Class
#End Region

End Class
