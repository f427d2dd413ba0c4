' Collects, for one AWindow, its series ID, three Glass group questions (glass type, exterior
' panel glass type and interior panel glass type) and the numeric value of its Call Height
' dimension. The constructor stores the window and then runs InitOtherFields, InitQuestions1 and
' InitDimensions. Each of these writes its own fields. Questions missing from the window's own
' Glass group are sought on the parent window by name. Unresolved questions leave their answer
' strings at Nothing, and an unresolved dimension leaves its value at -1.
Imports WeltaRia
Partial Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    Private Class WindowInfo_WNAIV798
        Public oWindow As AWindow
        ''' <summary>
        ''' Assigning Nothing to an Integer gives 0, which is kept when no window is supplied.
        ''' </summary>
        Public iSeriesID As Integer = Nothing
        ''' <summary>
        ''' Both CFNotSet_ flags start True, and their CF_ partners start False.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_ExteriorPanelGlassType As Question
        Public QV3_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q4_Glass_InteriorPanelGlassType As Question
        Public QV4_Glass_InteriorPanelGlassTypeAnswer As String

        Public D5_CallHeightFree As Dimension
        ''' <summary>
        ''' -1 marks "no Call Height read". It stays when oWindow is Nothing or FindDimension yields
        ''' Nothing.
        ''' </summary>
        Public DV5_CallHeightValue As Single = -1


        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return


            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return


            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            If Me.Group1_Glass IsNot Nothing Then
                Me.Q2_Glass_GlassType = Me.Group1_Glass.Questions("Glass Type")
                Me.Q3_Glass_ExteriorPanelGlassType = Me.Group1_Glass.Questions("Exterior Panel Glass Type")
                Me.Q4_Glass_InteriorPanelGlassType = Me.Group1_Glass.Questions("Interior Panel Glass Type")
            End If

            ' The three Glass questions fall back to the parent one by one. Only those still
            ' Nothing after the local indexer lookup are searched for.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q2_Glass_GlassType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", questionGroup, Me.Q2_Glass_GlassType)
                End If

                If Me.Q3_Glass_ExteriorPanelGlassType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", questionGroup, Me.Q3_Glass_ExteriorPanelGlassType)
                End If

                If Me.Q4_Glass_InteriorPanelGlassType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", questionGroup, Me.Q4_Glass_InteriorPanelGlassType)
                End If
            End If

            ' Answers are copied only for questions that were found, and only once, at
            ' construction.
            If Me.Q2_Glass_GlassType IsNot Nothing Then Me.QV2_Glass_GlassTypeAnswer = Me.Q2_Glass_GlassType.CurrentAnswerBackendName
            If Me.Q3_Glass_ExteriorPanelGlassType IsNot Nothing Then Me.QV3_Glass_ExteriorPanelGlassTypeAnswer = Me.Q3_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            If Me.Q4_Glass_InteriorPanelGlassType IsNot Nothing Then Me.QV4_Glass_InteriorPanelGlassTypeAnswer = Me.Q4_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Return


            ' The field itself is the argument and is the only thing tested afterwards, so a found
            ' dimension must come back through this argument. The dimension is searched for on
            ' this window only, with no parent fallback.
            Me.oWindow.FindDimension("Call Height", Me.D5_CallHeightFree)
            ' For example, if Call Height is found with Value 80, DV5_CallHeightValue becomes 80.
            ' If it is not found, the value stays -1.
            If Me.D5_CallHeightFree IsNot Nothing Then Me.DV5_CallHeightValue = Me.D5_CallHeightFree.Value
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' oWindow must be set before the initialisers run, since each returns immediately when
            ' it is Nothing.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitDimensions()
        End Sub
    End Class

End Class
