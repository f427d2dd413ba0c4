' Caches, for one window, its product type and four questions from the Sidelite Panel and Door
' Panel groups, together with each question's current answer backend name. The constructor stores
' the window, reads the product type, then resolves the two groups in turn. Each question comes
' from the window's own group first and from the parent window only when still missing; its answer
' is then copied into a QV string. Everything is read once during construction, so later model
' changes do not reach an existing instance.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Private Class WindowInfo_WNPIV628

#Region "Storage for block WNPIV628 of 'bom_assign_params'"

        Public oWindow As AWindow

        Public iPType As ProductTypes

        ' CAD_SW CFNotSet
        Public CFNotSet_ICAP576 As Boolean = True
        ''' <summary>
        ''' There are five CFNotSet_/CF_ pairs; each flag starts True and its CF_ partner starts
        ''' False. None of the routines in this class assign them.
        ''' </summary>
        Public CF_ICAP576 As Boolean
        Public CFNotSet_AcI578Crectangle As Boolean = True
        Public CF_AcI578Crectangle As Boolean
        Public CFNotSet_ICAP215 As Boolean = True
        Public CF_ICAP215 As Boolean
        Public CFNotSet_ICAP220 As Boolean = True
        Public CF_ICAP220 As Boolean
        Public CFNotSet_ICAP552 As Boolean = True
        Public CF_ICAP552 As Boolean

        ' QG Sidelite Panel in Q Group 1
        Public Group1_SidelitePanel As QuestionGroup
        ' Q Steel Sidelite Style in Q Group 1
        Public Q2_SidelitePanel_SteelSideliteStyle As Question
        Public QV2_SidelitePanel_SteelSideliteStyleAnswer As String
        ' Q Sidelite Glass Moulding in Q Group 1
        Public Q6_SidelitePanel_SideliteGlassMoulding As Question
        Public QV6_SidelitePanel_SideliteGlassMouldingAnswer As String

        ' QG Door Panel in Q Group 3
        Public Group3_DoorPanel As QuestionGroup
        ' Q Steel Slab Style in Q Group 3
        Public Q4_DoorPanel_SteelSlabStyle As Question
        Public QV4_DoorPanel_SteelSlabStyleAnswer As String
        ' Q Glass Moulding in Q Group 3
        Public Q5_DoorPanel_GlassMoulding As Question
        Public QV5_DoorPanel_GlassMouldingAnswer As String

#End Region

#Region "Init routines for block WNPIV628 of 'bom_assign_params'"

#Region "Init routines for window"

        <JitInPKCaching()> Private Sub InitOtherFields()
            ' With no window, iPType keeps its enum default, and every question field stays
            ' Nothing.
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

#End Region

#Region "Init routines for question group Sidelite Panel"

        'InitQuestions1
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SteelSideliteStyle = Group1_SidelitePanel.Questions.Item("Steel Sidelite Style")
                Q6_SidelitePanel_SideliteGlassMoulding = Group1_SidelitePanel.Questions.Item("Sidelite Glass Moulding")
            End If

            ' Only Sidelite Panel questions the local group did not supply are searched on the
            ' parent. dummy_group receives the group argument and is not read afterwards.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummy_group As QuestionGroup = Nothing
                If Q2_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", dummy_group, Q2_SidelitePanel_SteelSideliteStyle)
                End If
                If Q6_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", dummy_group, Q6_SidelitePanel_SideliteGlassMoulding)
                End If
            End If

            If Q2_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV2_SidelitePanel_SteelSideliteStyleAnswer = Q2_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            If Q6_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then QV6_SidelitePanel_SideliteGlassMouldingAnswer = Q6_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub
#End Region

#Region "Init routines for question group Door Panel"

        'InitQuestions2
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' Door Panel is looked up independently of Sidelite Panel, so a window lacking one
            ' group can still fill the other's questions.
            Group3_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then
                Q4_DoorPanel_SteelSlabStyle = Group3_DoorPanel.Questions.Item("Steel Slab Style")
                Q5_DoorPanel_GlassMoulding = Group3_DoorPanel.Questions.Item("Glass Moulding")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummy_group As QuestionGroup = Nothing
                If Q4_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", dummy_group, Q4_DoorPanel_SteelSlabStyle)
                End If
                If Q5_DoorPanel_GlassMoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", dummy_group, Q5_DoorPanel_GlassMoulding)
                End If
            End If

            ' For example, take a window with no parent whose Door Panel group has Steel Slab
            ' Style but not Glass Moulding. It fills QV4 and leaves QV5 Nothing.
            If Q4_DoorPanel_SteelSlabStyle IsNot Nothing Then QV4_DoorPanel_SteelSlabStyleAnswer = Q4_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            If Q5_DoorPanel_GlassMoulding IsNot Nothing Then QV5_DoorPanel_GlassMouldingAnswer = Q5_DoorPanel_GlassMoulding.CurrentAnswerBackendName
        End Sub
#End Region


        <JitInPKCaching()> Public Sub New(
           ByVal oWindow As AWindow)
            ' Stored before the calls because each routine reads this field and returns early
            ' while it is Nothing. InitOtherFields then runs before the two question routines.
            Me.oWindow = oWindow

            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub

#End Region

    End Class

End Class
