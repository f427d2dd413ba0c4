' Collects, for one AWindow, its product type and four questions, then copies each question's
' current backend answer name into a string field. The questions are the steel slab style (Door
' Panel), the steel sidelite style (Sidelite Panel), and the direct-set sidelite options and slab
' material (Unit Type). The constructor stores the window and then calls InitOtherFields followed
' by three question initialisers, one per group. Each initialiser writes only its own fields.
' Every question is looked up first in the window's own group, then on the parent window by group
' and question name. A question that cannot be resolved leaves both its fields at Nothing.
Imports WeltaRia
Partial Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    Private Class WindowInfo_WNAIV33
        Public oWindow As AWindow
        ''' <summary>
        ''' Assigning Nothing gives ProductTypes its default value, which remains if no window is
        ''' supplied.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Starts True, while its partner CF_IsXEemboss starts at the Boolean default False.
        ''' </summary>
        Public CFNotSet_IsXEemboss As Boolean = True
        Public CF_IsXEemboss As Boolean


        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q7_UnitType_SlabMaterial As Question
        Public QV7_UnitType_SlabMaterialAnswer As String


        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return


            ' This is the only value this method copies. It is skipped entirely when the window is
            ' Nothing.
            Me.iPType = Me.oWindow.ProductType
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return


            Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If Me.Group1_DoorPanel IsNot Nothing Then
                Me.Q2_DoorPanel_SteelSlabStyle = Me.Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' The parent lookup runs only for a question the window's own Door Panel group did not
            ' supply.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Me.Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            ' When neither this window nor its parent has the question, the answer string stays
            ' Nothing rather than becoming an empty string.
            If Me.Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then Me.QV2_DoorPanel_SteelSlabStyleAnswer = Me.Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return


            Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If Me.Group3_SidelitePanel IsNot Nothing Then
                Me.Q4_SidelitePanel_SteelSideliteStyle = Me.Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' Scratch output for FindQuestion; the group it receives is not used afterwards.
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Me.Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If Me.Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then Me.QV4_SidelitePanel_SteelSideliteStyleAnswer = Me.Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Return


            Me.Group5_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Me.Group5_UnitType IsNot Nothing Then
                ' Both Unit Type questions come from the same group fetch, so a missing group
                ' leaves both of them to the parent fallback.
                Me.Q6_UnitType_DirectSetSideliteOptions = Me.Group5_UnitType.Questions("Direct Set Sidelite Options")
                Me.Q7_UnitType_SlabMaterial = Me.Group5_UnitType.Questions("Slab Material")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim questionGroup As QuestionGroup = Nothing

                ' Each question is checked separately, so one found locally and one found on the
                ' parent can coexist.
                If Me.Q6_UnitType_DirectSetSideliteOptions Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", questionGroup, Me.Q6_UnitType_DirectSetSideliteOptions)
                End If

                If Me.Q7_UnitType_SlabMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", questionGroup, Me.Q7_UnitType_SlabMaterial)
                End If
            End If

            If Me.Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then Me.QV6_UnitType_DirectSetSideliteOptionsAnswer = Me.Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            If Me.Q7_UnitType_SlabMaterial IsNot Nothing Then Me.QV7_UnitType_SlabMaterialAnswer = Me.Q7_UnitType_SlabMaterial.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' oWindow is set first because every initialiser returns early when it is Nothing. In
            ' that case the fields keep their declared defaults.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class

End Class
