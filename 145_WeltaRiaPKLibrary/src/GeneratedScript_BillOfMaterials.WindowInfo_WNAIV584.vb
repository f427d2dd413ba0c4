' Captures, at construction, a window's product type and the answer backend names of four
' questions, one each from the Door Panel, Hardware, Unit Type and Frame groups. The constructor
' stores the window and then runs five Init methods, each of which returns immediately when the
' window is Nothing. Every question is first sought in the window's own group and, only if it is
' still missing and a parent window exists, through the parent's FindQuestion. No dimensions are
' read here, and no Init method reads what another writes, so the order of the calls does not
' affect the result.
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

    Private Class WindowInfo_WNAIV584
        Public oWindow As AWindow

        ''' <summary>
        ''' This stays ProductTypes.M if the constructor receives Nothing; this class keeps no
        ''' series ID.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.M

        ''' <summary>
        ''' There are two flag pairs; in each, the CFNotSet_ field is declared True and its CF_
        ''' partner starts False.
        ''' </summary>
        Public CFNotSet_AcI621Cf As Boolean = True
        Public CF_AcI621Cf As Boolean

        Public CFNotSet_AcI621Csa As Boolean = True
        Public CF_AcI621Csa As Boolean


        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_EdgeCapand18lockblock As Question
        Public QV2_DoorPanel_EdgeCapand18lockblockAnswer As String
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_HardwareType As Question
        Public QV4_Hardware_HardwareTypeAnswer As String
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_MullingConstructionMethod As Question
        Public QV6_UnitType_MullingConstructionMethodAnswer As String
        Public Group7_Frame As QuestionGroup
        Public Q8_Frame_InteriorFrameMaterial As Question
        Public QV8_Frame_InteriorFrameMaterialAnswer As String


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

            Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")

            If Not Me.Group1_DoorPanel Is Nothing Then
                ' The doubled quote escapes a literal quote, so the key contains 18 followed by a
                ' single double-quote character before lock block.
                Me.Q2_DoorPanel_EdgeCapand18lockblock = Me.Group1_DoorPanel.Questions("Edge Cap and 18"" lock block")
            End If

            ' With no parent window, a question missing locally simply stays Nothing, and so does
            ' its answer string.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q2_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", oGroup, Me.Q2_DoorPanel_EdgeCapand18lockblock)
                End If

            End If

            If Not Me.Q2_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                ' The answer is copied once at construction, so a later change to the answer is
                ' not reflected in this string.
                Me.QV2_DoorPanel_EdgeCapand18lockblockAnswer = Me.Q2_DoorPanel_EdgeCapand18lockblock.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Return

            End If

            ' Hardware Type is searched in the window's Hardware group first, and through the
            ' parent window only when that lookup leaves it Nothing.
            Me.Group3_Hardware = Me.oWindow.QuestionGroups("Hardware")

            If Not Me.Group3_Hardware Is Nothing Then
                Me.Q4_Hardware_HardwareType = Me.Group3_Hardware.Questions("Hardware Type")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q4_Hardware_HardwareType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oGroup, Me.Q4_Hardware_HardwareType)
                End If

            End If

            If Not Me.Q4_Hardware_HardwareType Is Nothing Then
                Me.QV4_Hardware_HardwareTypeAnswer = Me.Q4_Hardware_HardwareType.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then
                Return

            End If

            Me.Group5_UnitType = Me.oWindow.QuestionGroups("Unit Type")

            If Not Me.Group5_UnitType Is Nothing Then
                Me.Q6_UnitType_MullingConstructionMethod = Me.Group5_UnitType.Questions("Mulling Construction Method")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' oGroup is local to each Init method, so nothing from one method's parent search
                ' carries into another.
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q6_UnitType_MullingConstructionMethod Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Me.Q6_UnitType_MullingConstructionMethod)
                End If

            End If

            If Not Me.Q6_UnitType_MullingConstructionMethod Is Nothing Then
                Me.QV6_UnitType_MullingConstructionMethodAnswer = Me.Q6_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions4()
            If Me.oWindow Is Nothing Then
                Return

            End If

            Me.Group7_Frame = Me.oWindow.QuestionGroups("Frame")

            If Not Me.Group7_Frame Is Nothing Then
                ' If the Frame group exists but lacks Interior Frame Material, the question is
                ' still Nothing here and is searched for on the parent below.
                Me.Q8_Frame_InteriorFrameMaterial = Me.Group7_Frame.Questions("Interior Frame Material")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q8_Frame_InteriorFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", oGroup, Me.Q8_Frame_InteriorFrameMaterial)
                End If

            End If

            If Not Me.Q8_Frame_InteriorFrameMaterial Is Nothing Then
                Me.QV8_Frame_InteriorFrameMaterialAnswer = Me.Q8_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is stored first because every Init method returns early when this field
            ' is Nothing.
            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
            Me.InitQuestions4()
        End Sub

    End Class

End Class
