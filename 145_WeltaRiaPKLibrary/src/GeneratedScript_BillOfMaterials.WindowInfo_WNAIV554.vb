' Captures, at construction, a window's product type, the answer backend names of the Custom Slab
' Made To Order question in the Door Panel group and the Sidelite Custom Slab Made To Order
' question in the Sidelite Panel group, and the Panel Height value. The constructor stores the
' window and runs four Init methods, each returning at once if the window is Nothing. Missing
' questions fall back to the parent window, whereas Panel Height is read from this window only and
' stays -1.0F if absent.
Imports ZALDETIA.Components
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services
Imports ZALDETIA.Protocols
Imports ZALDETIA.BusinessLayer
Imports WeltaRia.Util
Imports WeltaRia.Reporting

Imports WeltaRia.DataAccessInterface
Imports WeltaRia.DynamicData
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Private Class WindowInfo_WNAIV554
        Public oWindow As AWindow

        ''' <summary>
        ''' Only the product type is kept here, with no series ID; it stays ProductTypes.M without a
        ''' window.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.M



        Public Group2_DoorPanel As QuestionGroup
        Public Q3_DoorPanel_CustomSlabMadeToOrder As Question
        Public QV3_DoorPanel_CustomSlabMadeToOrderAnswer As String
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
        Public QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String

        Public D1_PanelHeightFree As Dimension
        Public DV1_PanelHeightValue As Single = -1.0F


        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Return
            End If

            Me.iPType = Me.oWindow.ProductType
        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Return

            End If

            Me.Group2_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")

            If Not Me.Group2_DoorPanel Is Nothing Then
                Me.Q3_DoorPanel_CustomSlabMadeToOrder = Me.Group2_DoorPanel.Questions("Custom Slab Made To Order")
            End If

            ' The parent window is searched only when the Door Panel group or its question is
            ' missing locally and a parent exists.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q3_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", oGroup, Me.Q3_DoorPanel_CustomSlabMadeToOrder)
                End If

            End If

            ' The answer is copied once and does not follow later changes; it stays Nothing if the
            ' question was found nowhere.
            If Not Me.Q3_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
                Me.QV3_DoorPanel_CustomSlabMadeToOrderAnswer = Me.Q3_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Return

            End If

            Me.Group4_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")

            If Not Me.Group4_SidelitePanel Is Nothing Then
                Me.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder = Me.Group4_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", oGroup, Me.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder)
                End If

            End If

            If Not Me.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
                Me.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Me.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then
                Return
            End If

            ' Unlike the questions, there is no parent fallback: a Panel Height missing on this
            ' window leaves DV1 at -1.0F.
            Me.oWindow.FindDimension("Panel Height", Me.D1_PanelHeightFree)

            If Not Me.D1_PanelHeightFree Is Nothing Then
                Me.DV1_PanelHeightValue = Me.D1_PanelHeightFree.Value
            End If

        End Sub


        ''' <summary>
        ''' The window must be stored before the Init calls, since each one checks it first and does
        ''' nothing without it.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitDimensions()
        End Sub

    End Class

End Class
