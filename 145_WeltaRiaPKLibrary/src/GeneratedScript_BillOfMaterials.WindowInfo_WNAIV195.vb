' Builds a snapshot of one window's configuration when constructed: its product type and series
' ID, plus the backend names of the current answers to the Color question in the Color / Finish
' group and the Slab Material question in the Unit Type group. The constructor stores the window
' and then runs the three Init methods, each of which returns at once if the window is Nothing. No
' Init method reads a field that another one writes, so their order does not change the result. A
' question not found on the window is searched for on its parent window, and a question found
' nowhere leaves its answer string Nothing.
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

    Private Class WindowInfo_WNAIV195
        Public oWindow As AWindow

        Public iSeriesID As Integer
        ''' <summary>
        ''' This stays ProductTypes.M, and iSeriesID stays 0, when the constructor receives Nothing.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.M



        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Color As Question
        Public QV2_ColorFinish_ColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_SlabMaterial As Question
        Public QV4_UnitType_SlabMaterialAnswer As String


        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Return
            End If

            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iPType = Me.oWindow.ProductType
        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Return

            End If

            ' The window's own group takes priority; the parent window is consulted below only
            ' when this lookup leaves the question Nothing.
            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")

            If Not Me.Group1_ColorFinish Is Nothing Then
                Me.Q2_ColorFinish_Color = Me.Group1_ColorFinish.Questions("Color")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q2_ColorFinish_Color Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Color", oGroup, Me.Q2_ColorFinish_Color)
                End If

            End If

            If Not Me.Q2_ColorFinish_Color Is Nothing Then
                ' The answer is copied once here, so a later change to the question's answer is
                ' not seen through this field.
                Me.QV2_ColorFinish_ColorAnswer = Me.Q2_ColorFinish_Color.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Return

            End If

            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")

            If Not Me.Group3_UnitType Is Nothing Then
                Me.Q4_UnitType_SlabMaterial = Me.Group3_UnitType.Questions("Slab Material")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q4_UnitType_SlabMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oGroup, Me.Q4_UnitType_SlabMaterial)
                End If

            End If

            If Not Me.Q4_UnitType_SlabMaterial Is Nothing Then
                Me.QV4_UnitType_SlabMaterialAnswer = Me.Q4_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class

End Class
