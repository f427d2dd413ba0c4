' Collects, for one AWindow, its series ID, seven Glass questions, a Garden door model question,
' an internal-only Unit Type question, and the Call Width and Call Height dimensions. The
' constructor stores the window and then calls InitOtherFields, three question initialisers (one
' per group) and InitDimensions. No initialiser reads another's results. Questions are resolved
' first from the window's own group and then, if still Nothing and a parent window exists, by
' group and question name on the parent. Dimensions are looked up on this window only. Call Height
' is fetched twice so it can be kept both as backend answer text and as a numeric value, with -1
' standing for "not found".
Imports WeltaRia
Partial Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    Private Class WindowInfo_WNAIV799
        Public oWindow As AWindow
        ''' <summary>
        ''' Assigning Nothing gives the Integer default of 0, which is kept when oWindow is Nothing.
        ''' </summary>
        Public iSeriesID As Integer = Nothing
        ''' <summary>
        ''' Every CFNotSet_ flag here starts True, and every CF_ partner starts False.
        ''' </summary>
        Public CFNotSet_isQuestVisibleGlassGlassPurchasing As Boolean = True
        Public CF_isQuestVisibleGlassGlassPurchasing As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing As Boolean = True
        Public CF_isQuestVisibleGlassExteriorPanelGlassPurchasing As Boolean
        Public CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing As Boolean = True
        Public CF_isQuestVisibleGlassInteriorPanelGlassPurchasing As Boolean


        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_GlazingMethod As Question
        Public QV3_Glass_GlazingMethodAnswer As String
        Public Q8_Glass_GlassPurchasing As Question
        Public QV8_Glass_GlassPurchasingAnswer As String
        Public Q9_Glass_ExteriorPanelGlassType As Question
        Public QV9_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q10_Glass_InteriorPanelGlassType As Question
        Public QV10_Glass_InteriorPanelGlassTypeAnswer As String
        Public Q11_Glass_ExteriorPanelGlassPurchasing As Question
        Public QV11_Glass_ExteriorPanelGlassPurchasingAnswer As String
        Public Q12_Glass_InteriorPanelGlassPurchasing As Question
        Public QV12_Glass_InteriorPanelGlassPurchasingAnswer As String

        Public Group4_Garden As QuestionGroup
        Public Q5_Garden_DoorModel As Question
        Public QV5_Garden_DoorModelAnswer As String

        Public Group6_UnitType As QuestionGroup
        Public Q7_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        ''' <summary>
        ''' Call Width and the first Call Height field keep their answers as backend-name text.
        ''' </summary>
        Public D13_CallWidth As Dimension
        Public DV13_CallWidthAnswer As String

        Public D14_CallHeight As Dimension
        Public DV14_CallHeightAnswer As String

        ''' <summary>
        ''' This second Call Height field refers to the same dimension as D14. Only its numeric
        ''' Value is copied, into DV15.
        ''' </summary>
        Public D15_CallHeightFree As Dimension
        ''' <summary>
        ''' -1 means no numeric Call Height was read, either because there was no window or because
        ''' FindDimension yielded Nothing.
        ''' </summary>
        Public DV15_CallHeightValue As Single = -1


        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return


            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return


            ' If the Glass group is Nothing, all seven Glass questions stay Nothing here and rely
            ' entirely on the parent lookup below.
            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            If Me.Group1_Glass IsNot Nothing Then
                Me.Q2_Glass_GlassType = Me.Group1_Glass.Questions("Glass Type")
                Me.Q3_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
                ' Glass Purchasing and the two panel-specific purchasing questions are separate
                ' entries, each with its own field and answer string.
                Me.Q8_Glass_GlassPurchasing = Me.Group1_Glass.Questions("Glass Purchasing")
                Me.Q9_Glass_ExteriorPanelGlassType = Me.Group1_Glass.Questions("Exterior Panel Glass Type")
                Me.Q10_Glass_InteriorPanelGlassType = Me.Group1_Glass.Questions("Interior Panel Glass Type")
                Me.Q11_Glass_ExteriorPanelGlassPurchasing = Me.Group1_Glass.Questions("Exterior Panel Glass Purchasing")
                Me.Q12_Glass_InteriorPanelGlassPurchasing = Me.Group1_Glass.Questions("Interior Panel Glass Purchasing")
            End If

            ' Without a parent window, any question the local group lacked stays Nothing and its
            ' answer string is never set.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' A single scratch variable receives the group from all seven FindQuestion calls,
                ' and its value is never read afterwards.
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q2_Glass_GlassType Is Nothing Then
                    ' The field is passed in and tested again below, so a question found on the
                    ' parent must come back through this argument.
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", questionGroup, Me.Q2_Glass_GlassType)
                End If

                If Me.Q3_Glass_GlazingMethod Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", questionGroup, Me.Q3_Glass_GlazingMethod)
                End If

                If Me.Q8_Glass_GlassPurchasing Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Purchasing", questionGroup, Me.Q8_Glass_GlassPurchasing)
                End If

                If Me.Q9_Glass_ExteriorPanelGlassType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", questionGroup, Me.Q9_Glass_ExteriorPanelGlassType)
                End If

                If Me.Q10_Glass_InteriorPanelGlassType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", questionGroup, Me.Q10_Glass_InteriorPanelGlassType)
                End If

                If Me.Q11_Glass_ExteriorPanelGlassPurchasing Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Purchasing", questionGroup, Me.Q11_Glass_ExteriorPanelGlassPurchasing)
                End If

                If Me.Q12_Glass_InteriorPanelGlassPurchasing Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Purchasing", questionGroup, Me.Q12_Glass_InteriorPanelGlassPurchasing)
                End If
            End If

            ' Each answer is copied only when its question was resolved. The strings are taken
            ' once at construction and do not follow later answer changes.
            If Me.Q2_Glass_GlassType IsNot Nothing Then Me.QV2_Glass_GlassTypeAnswer = Me.Q2_Glass_GlassType.CurrentAnswerBackendName
            If Me.Q3_Glass_GlazingMethod IsNot Nothing Then Me.QV3_Glass_GlazingMethodAnswer = Me.Q3_Glass_GlazingMethod.CurrentAnswerBackendName
            If Me.Q8_Glass_GlassPurchasing IsNot Nothing Then Me.QV8_Glass_GlassPurchasingAnswer = Me.Q8_Glass_GlassPurchasing.CurrentAnswerBackendName
            If Me.Q9_Glass_ExteriorPanelGlassType IsNot Nothing Then Me.QV9_Glass_ExteriorPanelGlassTypeAnswer = Me.Q9_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            If Me.Q10_Glass_InteriorPanelGlassType IsNot Nothing Then Me.QV10_Glass_InteriorPanelGlassTypeAnswer = Me.Q10_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            If Me.Q11_Glass_ExteriorPanelGlassPurchasing IsNot Nothing Then Me.QV11_Glass_ExteriorPanelGlassPurchasingAnswer = Me.Q11_Glass_ExteriorPanelGlassPurchasing.CurrentAnswerBackendName
            If Me.Q12_Glass_InteriorPanelGlassPurchasing IsNot Nothing Then Me.QV12_Glass_InteriorPanelGlassPurchasingAnswer = Me.Q12_Glass_InteriorPanelGlassPurchasing.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Return


            ' The Garden group is fetched independently of Glass, so a window can have one group
            ' without the other.
            Me.Group4_Garden = Me.oWindow.QuestionGroups("Garden")
            If Me.Group4_Garden IsNot Nothing Then
                Me.Q5_Garden_DoorModel = Me.Group4_Garden.Questions("Door Model")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q5_Garden_DoorModel Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Garden", "Door Model", questionGroup, Me.Q5_Garden_DoorModel)
                End If
            End If

            ' When no door model question is resolved, QV5_Garden_DoorModelAnswer stays Nothing.
            If Me.Q5_Garden_DoorModel IsNot Nothing Then Me.QV5_Garden_DoorModelAnswer = Me.Q5_Garden_DoorModel.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Return


            Me.Group6_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Me.Group6_UnitType IsNot Nothing Then
                ' The question name has two spaces before the parenthesis. It is repeated exactly
                ' in the parent lookup, so both strings must change together.
                Me.Q7_UnitType_ShowAdditionalOptionsInternalOnly = Me.Group6_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim questionGroup As QuestionGroup = Nothing

                If Me.Q7_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                    ' The parent is searched only when the window's own Unit Type group did not
                    ' supply this question.
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", questionGroup, Me.Q7_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
            End If

            If Me.Q7_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then Me.QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Me.Q7_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Return


            ' FindDimension is called on this window only. Unlike questions, dimensions have no
            ' parent-window fallback.
            Me.oWindow.FindDimension("Call Width", Me.D13_CallWidth)
            ' The dimension's CurrentAnswerBackendName is copied as text, not its numeric Value.
            If Me.D13_CallWidth IsNot Nothing Then Me.DV13_CallWidthAnswer = Me.D13_CallWidth.CurrentAnswerBackendName

            ' Call Height is looked up here and again two statements later under the same name.
            ' The two fields therefore receive whatever FindDimension returns for that name on
            ' each call.
            Me.oWindow.FindDimension("Call Height", Me.D14_CallHeight)
            If Me.D14_CallHeight IsNot Nothing Then Me.DV14_CallHeightAnswer = Me.D14_CallHeight.CurrentAnswerBackendName

            Me.oWindow.FindDimension("Call Height", Me.D15_CallHeightFree)
            ' For example, if Call Height has Value 80, DV15_CallHeightValue becomes 80 and
            ' DV14_CallHeightAnswer holds its backend answer text. If the dimension is not found,
            ' DV15 stays -1 and DV14 stays Nothing.
            If Me.D15_CallHeightFree IsNot Nothing Then Me.DV15_CallHeightValue = Me.D15_CallHeightFree.Value
        End Sub

        <Global.WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' oWindow is assigned first because all five initialisers return early when it is
            ' Nothing. In that case every field keeps its declared default.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
            Me.InitDimensions()
        End Sub
    End Class

End Class
