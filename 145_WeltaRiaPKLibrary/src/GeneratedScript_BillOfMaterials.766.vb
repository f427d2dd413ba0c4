' Holder classes nested in the bill-of-materials script copy values out of a window set, a window
' or a grille app when they are built, so later code reads plain fields instead of repeating
' lookups. Each constructor stores its source and then runs its Init methods in a fixed order.
' Every Init returns at once when the source is Nothing, which leaves the field defaults in place:
' -1 for dimension values, 0 for numbers and product types, and Nothing for answers and
' references. Question answers come from the window's own named group first, and from the parent
' window only when that fails. The copied answer strings and dimension values are read once, so
' they do not follow later edits to the source.
Option Strict Off
Option Explicit On 

Imports System
Imports WeltaRia.DA
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowSet Class Info Holder"
    Partial Private Class WindowSetInfo_WNPV390

        ''' <summary>
        ''' Reads the frame width from the window set's Dimensions collection by the name "Overall
        ''' Frame Width", with no parent search and no FindDimension helper, unlike the window
        ''' holders below. It depends on windowSet already being assigned, which the constructor
        ''' does first.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If windowSet Is Nothing Then Return
            ' The dimension object is kept alongside its value, so the live object stays reachable
            ' while DV33 holds the number read at this moment.
            D33_OverallFrameWidthFree = windowSet.Dimensions.Item("Overall Frame Width")

            If D33_OverallFrameWidthFree IsNot Nothing Then
                ' Only a dimension that was found updates DV33; otherwise the field keeps -1.
                ' Under Option Strict Off, Value is converted implicitly to Single here if its
                ' type differs.
                DV33_OverallFrameWidthValue = D33_OverallFrameWidthFree.Value
            End If
        End Sub
        ''' <summary>
        ''' The -1 default remains when windowSet is Nothing or the lookup gave Nothing. A -1 here
        ''' therefore means either that no read happened or that the dimension itself held -1.
        ''' </summary>
        Public DV33_OverallFrameWidthValue As Single = -1

        ''' <summary>
        ''' The assignment must come before InitDimensions, because that method reads Me.windowSet
        ''' and returns early while it is Nothing. Swapping the two lines would always leave DV33 at
        ''' -1.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal windowSet As AWindowset)

            Me.windowSet = windowSet
            Me.InitDimensions()
        End Sub

    End Class 'WindowSetInfo_WNPV390


#End Region

#Region "Window Class Info Holders"

#Region "WindowInfo_WNPV362"
    ''' <summary>
    ''' Captures the backend answer of the "Luma Frame Vintage" question in the "Frame" group for
    ''' one window, all in a single pass run by its constructor.
    ''' </summary>
    Private Class WindowInfo_WNPV362
        Public oWindow As AWindow

        ''' <summary>
        ''' Finds the question in two lookups, then copies the answer. First it tries the window's
        ''' own "Frame" group, then the parent's FindQuestion when the first try found nothing.
        ''' Example: a window with no "Frame" group but a parent that has the question ends with
        ''' Group1_Frame = Nothing, Q2 set from the parent, and QV2 holding the parent question's
        ''' backend name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' If this gives Nothing, the question step just below is skipped, and only the parent
            ' search can still fill Q2.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaFrameVintage = Group1_Frame.Questions.Item("Luma Frame Vintage")
            End If

            ' Without a parent, a question missing from the window's own group stays Nothing, and
            ' so does its answer.
            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                ' The parent is searched only when the own lookup failed, so a question on this
                ' window wins over one on the parent. The group that FindQuestion reports lands in
                ' the throwaway oTempQG, so Group1_Frame is never updated from the parent.
                If Q2_Frame_LumaFrameVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", oTempQG, Q2_Frame_LumaFrameVintage)
            End If

            If Q2_Frame_LumaFrameVintage IsNot Nothing Then
                ' The backend name is copied as a string at this moment; changing the answer later
                ' does not change QV2 unless a new holder is built.
                QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Holds only the window's own group, so it can be Nothing even when Q2 was found through
        ''' the parent.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaFrameVintage As Question
        ''' <summary>
        ''' Stays Nothing, not an empty string, when neither the window nor its parent yielded the
        ''' question.
        ''' </summary>
        Public QV2_Frame_LumaFrameVintageAnswer As String

        ''' <summary>
        ''' oWindow must be assigned first, since InitQuestions1 returns immediately while oWindow
        ''' is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class 'WindowInfo_WNPV362
#End Region

#Region "WindowInfo_WNPV345"
    ''' <summary>
    ''' Holds the base product type and the "Operating Panel (Exterior View)" answer of one window.
    ''' WindowInfo_WNPV299 and WindowInfo_WNPV301 repeat exactly these fields and steps as separate
    ''' types.
    ''' </summary>
    Private Class WindowInfo_WNPV345
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Stays 0 when no window was passed, because InitOtherFields returns before reading
        ''' BaseProductType.
        ''' </summary>
        Public iBasePType As ProductTypes = 0

        ''' <summary>
        ''' Runs the same own-group-then-parent lookup as the Frame question above, here against the
        ''' "Unit Type" group.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                ' The parent search receives the same group and question names as the own lookup
                ' above, so both steps look for the same pair.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oTempQG, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 write separate fields, so their order does not change
        ''' the result; both need only oWindow to be set beforehand.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class 'WindowInfo_WNPV345
#End Region

#Region "WindowInfo_WNPV341"
    ''' <summary>
    ''' Captures the "Slab Material" answer from the "Unit Type" group of one window.
    ''' </summary>
    Private Class WindowInfo_WNPV341
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions.Item("Slab Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                ' When the window's own group lacks the question and a parent exists, the search
                ' falls back to the parent here. If both lookups fail, QV2 ends as Nothing.
                If Q2_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oTempQG, Q2_UnitType_SlabMaterial)
            End If

            If Q2_UnitType_SlabMaterial IsNot Nothing Then
                QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        Public QV2_UnitType_SlabMaterialAnswer As String

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class 'WindowInfo_WNPV341
#End Region

#Region "WindowInfo_WNPV343"
    ''' <summary>
    ''' Captures the "Staining Kit Quantity" answer from the "Color / Finish" group of one window.
    ''' </summary>
    Private Class WindowInfo_WNPV343
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")

            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_StainingKitQuantity = Group1_ColorFinish.Questions.Item("Staining Kit Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_ColorFinish_StainingKitQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining Kit Quantity", oTempQG, Q2_ColorFinish_StainingKitQuantity)
            End If

            If Q2_ColorFinish_StainingKitQuantity IsNot Nothing Then
                ' The quantity is kept as the backend answer text. No numeric conversion happens
                ' here, so the field holds a string.
                QV2_ColorFinish_StainingKitQuantityAnswer = Q2_ColorFinish_StainingKitQuantity.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_StainingKitQuantity As Question
        Public QV2_ColorFinish_StainingKitQuantityAnswer As String

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class 'WindowInfo_WNPV343
#End Region

#Region "WindowInfo_WNPV288"
    ''' <summary>
    ''' Holds only the series ID of one window.
    ''' </summary>
    Private Class WindowInfo_WNPV288
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' The Integer default of 0 is what remains when no window was passed.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class 'WindowInfo_WNPV288
#End Region

#Region "WindowInfo_WNPV337"
    ''' <summary>
    ''' Captures the "Decorative Shelf" answer from the "Door Panel" group of one window.
    ''' </summary>
    Private Class WindowInfo_WNPV337
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")

            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DecorativeShelf = Group1_DoorPanel.Questions.Item("Decorative Shelf")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_DoorPanel_DecorativeShelf Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Decorative Shelf", oTempQG, Q2_DoorPanel_DecorativeShelf)
            End If

            If Q2_DoorPanel_DecorativeShelf IsNot Nothing Then
                QV2_DoorPanel_DecorativeShelfAnswer = Q2_DoorPanel_DecorativeShelf.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DecorativeShelf As Question
        Public QV2_DoorPanel_DecorativeShelfAnswer As String

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class 'WindowInfo_WNPV337
#End Region

#Region "WindowInfo_WNPV317"
    ''' <summary>
    ''' Holds only the base product type. The value stays 0 when oWindow is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNPV317
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iBasePType = oWindow.BaseProductType
        End Sub
        Public iBasePType As ProductTypes = 0

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class 'WindowInfo_WNPV317
#End Region

#Region "WindowInfo_WNPV296"
    ''' <summary>
    ''' Holds the series ID and the "Frame Width" dimension of one window.
    ''' </summary>
    Private Class WindowInfo_WNPV296
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iSeriesID = oWindow.SeriesID
        End Sub
        Public iSeriesID As Integer

        ''' <summary>
        ''' Unlike the window-set holder, this gets the dimension from oWindow.FindDimension, which
        ''' fills D1_FrameWidthFree through its second argument instead of through an indexed
        ''' collection.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Return
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)

            ' If FindDimension leaves D1 as Nothing, DV1 keeps its -1 default.
            If D1_FrameWidthFree IsNot Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If
        End Sub
        Public D1_FrameWidthFree As Dimension
        ''' <summary>
        ''' The -1 also remains when oWindow is Nothing, since InitDimensions returns before the
        ''' search.
        ''' </summary>
        Public DV1_FrameWidthValue As Single = -1

        ''' <summary>
        ''' InitOtherFields and InitDimensions write separate fields, so only the prior assignment
        ''' of oWindow matters for their results.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitDimensions()
        End Sub
    End Class 'WindowInfo_WNPV296
#End Region

#Region "WindowInfo_WNPV299"
    ''' <summary>
    ''' Same fields and steps as WindowInfo_WNPV345, kept as a separate type.
    ''' </summary>
    Private Class WindowInfo_WNPV299
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iBasePType = oWindow.BaseProductType
        End Sub
        Public iBasePType As ProductTypes = 0

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oTempQG, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class 'WindowInfo_WNPV299
#End Region

#Region "WindowInfo_WNPV301"
    ''' <summary>
    ''' Same fields and steps as WindowInfo_WNPV345 and WindowInfo_WNPV299, kept as a separate type.
    ''' </summary>
    Private Class WindowInfo_WNPV301
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iBasePType = oWindow.BaseProductType
        End Sub
        Public iBasePType As ProductTypes = 0

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oTempQG, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class 'WindowInfo_WNPV301
#End Region

#Region "WindowInfo_WNPV300"
    ''' <summary>
    ''' Holds the series ID, product type and base product type, together with two answers:
    ''' "Operating Panel (Exterior View)" from "Unit Type" and "Complete Door" from "Frame".
    ''' </summary>
    Private Class WindowInfo_WNPV300
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iSeriesID = oWindow.SeriesID
            ' ProductType and BaseProductType are read separately, and each stays 0 if oWindow is
            ' Nothing.
            Me.iPType = oWindow.ProductType
            Me.iBasePType = oWindow.BaseProductType
        End Sub
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0
        Public iBasePType As ProductTypes = 0

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oTempQG, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Repeats the lookup for a second question, and decides its parent fallback on its own. Q2
        ''' can therefore come from the window while Q4 comes from the parent, or the reverse.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_Frame = oWindow.QuestionGroups.Item("Frame")

            If Group3_Frame IsNot Nothing Then
                Q4_Frame_CompleteDoor = Group3_Frame.Questions.Item("Complete Door")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q4_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oTempQG, Q4_Frame_CompleteDoor)
            End If

            If Q4_Frame_CompleteDoor IsNot Nothing Then
                QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_CompleteDoor As Question
        Public QV4_Frame_CompleteDoorAnswer As String

        ''' <summary>
        ''' The three Init steps write disjoint fields, so only the prior assignment of oWindow
        ''' matters for their results.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class 'WindowInfo_WNPV300
#End Region

#Region "WindowInfo_WNPV308"
    ''' <summary>
    ''' Holds only the series ID and base product type. Both stay 0 when oWindow is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNPV308
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            Me.iSeriesID = oWindow.SeriesID
            Me.iBasePType = oWindow.BaseProductType
        End Sub
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = 0

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class 'WindowInfo_WNPV308
#End Region

#Region "WindowInfo_WNPV105"
    ''' <summary>
    ''' Holds the GPI of the grille pattern that GetGrillePatternFromThisOrParent returns for this
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNPV105
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' The search across this window and its parent is left to
            ' GetGrillePatternFromThisOrParent. A Nothing result leaves iGPI untouched.
            Dim gp As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If gp IsNot Nothing Then
                Me.iGPI = gp.GPI
            End If
        End Sub
        ''' <summary>
        ''' A 0 here means no window, no pattern found, or a pattern whose GPI is 0; the field alone
        ''' cannot tell these apart.
        ''' </summary>
        Public iGPI As Integer

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class 'WindowInfo_WNPV105
#End Region

#Region "WindowInfo_WNPV137"
    ''' <summary>
    ''' Same steps as WindowInfo_WNPV105, kept as a separate type.
    ''' </summary>
    Private Class WindowInfo_WNPV137
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Dim gp As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If gp IsNot Nothing Then
                Me.iGPI = gp.GPI
            End If
        End Sub
        Public iGPI As Integer

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class 'WindowInfo_WNPV137
#End Region

#Region "WindowInfo_WNPV77"
    ''' <summary>
    ''' Holds the base product type as text, not as a ProductTypes value.
    ''' </summary>
    Private Class WindowInfo_WNPV77
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' ToString is applied to the BaseProductType result. When no window was given,
            ' sBasePType stays Nothing rather than becoming an empty string.
            Me.sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        Public sBasePType As String

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

        ''' <summary>
        ''' Neither flag is assigned anywhere in this class. CFNotSet starts True and CF starts
        ''' False, so any change has to come from code holding the instance.
        ''' </summary>
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
    End Class 'WindowInfo_WNPV77
#End Region

#Region "WindowInfo_WNPV335"
    ''' <summary>
    ''' Captures two answers: "Dynastie Moulding Installation" from "Door Panel" and "Sidelite
    ''' Dynastie Moulding Installation Option" from "Sidelite Panel".
    ''' </summary>
    Private Class WindowInfo_WNPV335
        Public oWindow As AWindow

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")

            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DynastieMouldingInstallation = Group1_DoorPanel.Questions.Item("Dynastie Moulding Installation")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_DoorPanel_DynastieMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Dynastie Moulding Installation", oTempQG, Q2_DoorPanel_DynastieMouldingInstallation)
            End If

            If Q2_DoorPanel_DynastieMouldingInstallation IsNot Nothing Then
                QV2_DoorPanel_DynastieMouldingInstallationAnswer = Q2_DoorPanel_DynastieMouldingInstallation.CurrentAnswerBackendName
            End If
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DynastieMouldingInstallation As Question
        Public QV2_DoorPanel_DynastieMouldingInstallationAnswer As String

        ''' <summary>
        ''' This lookup runs independently of InitQuestions1. A missing "Door Panel" group does not
        ''' stop the "Sidelite Panel" lookup, and each question falls back to the parent separately.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")

            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteDynastieMouldingInstallationOption = Group3_SidelitePanel.Questions.Item("Sidelite Dynastie Moulding Installation Option")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Dynastie Moulding Installation Option", oTempQG, Q4_SidelitePanel_SideliteDynastieMouldingInstallationOption)
            End If

            If Q4_SidelitePanel_SideliteDynastieMouldingInstallationOption IsNot Nothing Then
                QV4_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = Q4_SidelitePanel_SideliteDynastieMouldingInstallationOption.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteDynastieMouldingInstallationOption As Question
        Public QV4_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer As String

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class 'WindowInfo_WNPV335
#End Region

#End Region

#Region "Grille Info Holders"

#Region "GrilleAppInfo_WNPV138"
    ''' <summary>
    ''' Holds the GAI of one grille app. iGAI stays 0 when ga is Nothing.
    ''' </summary>
    Private Class GrilleAppInfo_WNPV138
        Public ga As AGrilleApp
        Public iGAI As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            Me.iGAI = ga.GAI
        End Sub

        ''' <summary>
        ''' ga must be set before InitOtherFields, which returns early while it is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            Me.InitOtherFields()
        End Sub
    End Class 'GrilleAppInfo_WNPV138
#End Region

#End Region

#Region "WindowInfo_WNPV330"
    ''' <summary>
    ''' Captures "Glass Quantity" from "Door Panel" and "Sidelite Glass Quantity" from "Sidelite
    ''' Panel". It sits outside the window-holder region but follows the same construction steps.
    ''' </summary>
    Private Class WindowInfo_WNPV330
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As Question
        ''' <summary>
        ''' Stays Nothing when neither the window's "Door Panel" group nor the parent yields the
        ''' question.
        ''' </summary>
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassQuantity As Question
        Public QV4_SidelitePanel_SideliteGlassQuantityAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")

            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oTempQG, Q2_DoorPanel_GlassQuantity)
            End If

            If Q2_DoorPanel_GlassQuantity IsNot Nothing Then
                QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs independently of InitQuestions1, so a door-panel answer can be present while the
        ''' sidelite answer is Nothing, or the reverse.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")

            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassQuantity = Group3_SidelitePanel.Questions.Item("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", oTempQG, Q4_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q4_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassQuantityAnswer = Q4_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class 'WindowInfo_WNPV330
#End Region

#Region "WindowInfo_WNPV331"
    ''' <summary>
    ''' Holds the same two glass-quantity answers as WindowInfo_WNPV330, plus the window's product
    ''' type.
    ''' </summary>
    Private Class WindowInfo_WNPV331
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 if oWindow is Nothing, since InitOtherFields returns before reading ProductType.
        ''' </summary>
        Public iPType As ProductTypes = 0
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As Question
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassQuantity As Question
        Public QV4_SidelitePanel_SideliteGlassQuantityAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            Me.iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")

            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oTempQG, Q2_DoorPanel_GlassQuantity)
            End If

            If Q2_DoorPanel_GlassQuantity IsNot Nothing Then
                QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")

            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassQuantity = Group3_SidelitePanel.Questions.Item("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then 'this block not necessary for item-level
                Dim oTempQG As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", oTempQG, Q4_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q4_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassQuantityAnswer = Q4_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields runs first, but the question steps never read iPType, so the order
        ''' matters only in that oWindow must already be assigned.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class 'WindowInfo_WNPV331
#End Region

End Class 'GeneratedScript_BillOfMaterials
