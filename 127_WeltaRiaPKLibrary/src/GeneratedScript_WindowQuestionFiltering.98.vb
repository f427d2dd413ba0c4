' Captures a snapshot of configured questions and their answers for a window, plus a grille
' application's index, for use in filtering. The window class's constructor stores the window and
' then runs one initializer per question group. Each initializer looks up a named group and its
' named questions on the window itself. Any question still missing is searched for on the parent
' window, if there is one. Each question that was found then has its current backend answer name
' copied into a matching answer field, so those fields hold values as of construction time.
Imports WeltaRia

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    Partial Private Class WindowInfo_GAPF

        ' Window Info
        Public iShape As WindowTypes = 0
        Public iPType As ProductTypes = 0

        ' *** Window Questions Used for Filtering ***



#Region "Group1_Garden"


        ' Garden

#End Region


#Region "Group3_Glass"


        ' Glass

#End Region


#Region "Group9_UnitType"


        ' Unit Type

#End Region


#Region "Group11_DoorPanel"


        ' Door Panel

#End Region


#Region "Group13_SidelitePanel"


        ' Sidelite Panel

#End Region


#Region "Private InitQuestions"
        ''' <summary>Group1_Garden, Q2_Garden_DoorModel</summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()

            ' Every initializer stops here when no window was supplied, leaving its group,
            ' question and answer fields at their defaults; the constructor must therefore assign
            ' oWindow before calling any initializer.
            If oWindow Is Nothing Then Return

            ' The group is fetched by its display name. Question lookups are attempted only when
            ' the group came back non-Nothing.
            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            ' The parent window is a fallback source. The empty Then-branch means the parent is
            ' searched only for a question that the window's own group did not yield, so a
            ' question on the window itself always takes precedence over the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' The group argument is a scratch variable. It is declared once per initializer
                ' and reused across that initializer's FindQuestion calls; its result is never
                ' read afterwards.
                Dim oQG As QuestionGroup = Nothing
                If Q2_Garden_DoorModel IsNot Nothing Then
                Else
                    ' The question field is passed to FindQuestion so that the parent lookup can
                    ' supply it. Group and question names must match the ones used for the
                    ' window's own lookup.
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oQG, Q2_Garden_DoorModel)
                End If
            End If

            ' The answer is read only after both lookups have run, so it comes from whichever
            ' source supplied the question. If neither source had the question, the answer field
            ' keeps its prior value.
            If Q2_Garden_DoorModel IsNot Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>Group3_Glass, Q4_Glass_GlassType, Q5_Glass_ExteriorPanelGlassType, Q6_Glass_InteriorPanelGlassType, Q7_Glass_GlazingMethod, Q8_Glass_DMAGlassVintage</summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()

            ' Same pattern as InitQuestions1, applied to five questions in the Glass group.
            If oWindow Is Nothing Then Return

            Group3_Glass = oWindow.QuestionGroups("Glass")
            If Group3_Glass IsNot Nothing Then
                Q4_Glass_GlassType = Group3_Glass.Questions("Glass Type")
                Q5_Glass_ExteriorPanelGlassType = Group3_Glass.Questions("Exterior Panel Glass Type")
                Q6_Glass_InteriorPanelGlassType = Group3_Glass.Questions("Interior Panel Glass Type")
                Q7_Glass_GlazingMethod = Group3_Glass.Questions("Glazing Method")
                Q8_Glass_DMAGlassVintage = Group3_Glass.Questions("DMA Glass Vintage")
            End If
            ' Each of the five Glass questions is checked independently. For example, if the
            ' window's group has Glass Type but lacks Glazing Method, only Glazing Method is
            ' searched for on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_Glass_GlassType IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oQG, Q4_Glass_GlassType)
                End If
                If Q5_Glass_ExteriorPanelGlassType IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oQG, Q5_Glass_ExteriorPanelGlassType)
                End If
                If Q6_Glass_InteriorPanelGlassType IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oQG, Q6_Glass_InteriorPanelGlassType)
                End If
                If Q7_Glass_GlazingMethod IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oQG, Q7_Glass_GlazingMethod)
                End If
                If Q8_Glass_DMAGlassVintage IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", oQG, Q8_Glass_DMAGlassVintage)
                End If
            End If

            ' The answers are copied one by one, so a missing question leaves only its own answer
            ' field unset and does not stop the others.
            If Q4_Glass_GlassType IsNot Nothing Then
                QV4_Glass_GlassTypeAnswer = Q4_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Q5_Glass_ExteriorPanelGlassType IsNot Nothing Then
                QV5_Glass_ExteriorPanelGlassTypeAnswer = Q5_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Q6_Glass_InteriorPanelGlassType IsNot Nothing Then
                QV6_Glass_InteriorPanelGlassTypeAnswer = Q6_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Q7_Glass_GlazingMethod IsNot Nothing Then
                QV7_Glass_GlazingMethodAnswer = Q7_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            If Q8_Glass_DMAGlassVintage IsNot Nothing Then
                QV8_Glass_DMAGlassVintageAnswer = Q8_Glass_DMAGlassVintage.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>Group9_UnitType, Q10_UnitType_UnitType, Q15_UnitType_OperationVenting, Q16_UnitType_ShowAdditionalOptionsInternalOnly, Q22_UnitType_DirectSetSideliteOptions, Q23_UnitType_CommodityDoor</summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()

            ' Same pattern, applied to the Unit Type group, whose first question shares the
            ' group's name.
            If oWindow Is Nothing Then Return

            Group9_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group9_UnitType IsNot Nothing Then
                Q10_UnitType_UnitType = Group9_UnitType.Questions("Unit Type")
                Q15_UnitType_OperationVenting = Group9_UnitType.Questions("Operation / Venting")
                ' This name contains two spaces before the parenthesis. The parent lookup below
                ' uses the identical string, and the two must stay in step.
                Q16_UnitType_ShowAdditionalOptionsInternalOnly = Group9_UnitType.Questions("Show Additional Options  (Internal Only)")
                Q22_UnitType_DirectSetSideliteOptions = Group9_UnitType.Questions("Direct Set Sidelite Options")
                Q23_UnitType_CommodityDoor = Group9_UnitType.Questions("Commodity Door")
            End If
            ' The fallback for each of the five Unit Type questions is gated by its own null
            ' check, so they can be resolved from different windows.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q10_UnitType_UnitType IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQG, Q10_UnitType_UnitType)
                End If
                If Q15_UnitType_OperationVenting IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oQG, Q15_UnitType_OperationVenting)
                End If
                If Q16_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQG, Q16_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
                If Q22_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQG, Q22_UnitType_DirectSetSideliteOptions)
                End If
                If Q23_UnitType_CommodityDoor IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oQG, Q23_UnitType_CommodityDoor)
                End If
            End If

            ' These answers are captured once. A later change to a question's answer is not seen
            ' here unless the object is rebuilt.
            If Q10_UnitType_UnitType IsNot Nothing Then
                QV10_UnitType_UnitTypeAnswer = Q10_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Q15_UnitType_OperationVenting IsNot Nothing Then
                QV15_UnitType_OperationVentingAnswer = Q15_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
            If Q16_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
                QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q16_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
            If Q22_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV22_UnitType_DirectSetSideliteOptionsAnswer = Q22_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Q23_UnitType_CommodityDoor IsNot Nothing Then
                QV23_UnitType_CommodityDoorAnswer = Q23_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>Group11_DoorPanel, Q12_DoorPanel_StandardGlazingMethod, Q17_DoorPanel_GlassSize, Q19_DoorPanel_DoorGlassFamily, Q21_DoorPanel_StandardGlazingType</summary>
        <JitInPKCaching()>
        Private Sub InitQuestions4()

            ' Same pattern, applied to four questions in the Door Panel group.
            If oWindow Is Nothing Then Return

            Group11_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group11_DoorPanel IsNot Nothing Then
                Q12_DoorPanel_StandardGlazingMethod = Group11_DoorPanel.Questions("Standard Glazing Method")
                Q17_DoorPanel_GlassSize = Group11_DoorPanel.Questions("Glass Size")
                Q19_DoorPanel_DoorGlassFamily = Group11_DoorPanel.Questions("Door Glass Family")
                Q21_DoorPanel_StandardGlazingType = Group11_DoorPanel.Questions("Standard Glazing Type")
            End If
            ' Only the Door Panel questions that are still Nothing after the group lookup are
            ' searched for on the parent window.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q12_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oQG, Q12_DoorPanel_StandardGlazingMethod)
                End If
                If Q17_DoorPanel_GlassSize IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQG, Q17_DoorPanel_GlassSize)
                End If
                If Q19_DoorPanel_DoorGlassFamily IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQG, Q19_DoorPanel_DoorGlassFamily)
                End If
                If Q21_DoorPanel_StandardGlazingType IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oQG, Q21_DoorPanel_StandardGlazingType)
                End If
            End If

            ' Each answer field is filled from the question that was resolved above.
            If Q12_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV12_DoorPanel_StandardGlazingMethodAnswer = Q12_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q17_DoorPanel_GlassSize IsNot Nothing Then
                QV17_DoorPanel_GlassSizeAnswer = Q17_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            If Q19_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV19_DoorPanel_DoorGlassFamilyAnswer = Q19_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q21_DoorPanel_StandardGlazingType IsNot Nothing Then
                QV21_DoorPanel_StandardGlazingTypeAnswer = Q21_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>Group13_SidelitePanel, Q14_SidelitePanel_SideliteStandardGlazingMethod, Q18_SidelitePanel_SideliteGlassSize, Q20_SidelitePanel_SideliteGlassFamily</summary>
        <JitInPKCaching()>
        Private Sub InitQuestions5()

            ' Same pattern, applied to three questions in the Sidelite Panel group.
            If oWindow Is Nothing Then Return

            Group13_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group13_SidelitePanel IsNot Nothing Then
                Q14_SidelitePanel_SideliteStandardGlazingMethod = Group13_SidelitePanel.Questions("Sidelite Standard Glazing Method")
                Q18_SidelitePanel_SideliteGlassSize = Group13_SidelitePanel.Questions("Sidelite Glass Size")
                Q20_SidelitePanel_SideliteGlassFamily = Group13_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            ' The parent fallback for the sidelite questions uses the same group and question
            ' names as the lookup above.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q14_SidelitePanel_SideliteStandardGlazingMethod IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", oQG, Q14_SidelitePanel_SideliteStandardGlazingMethod)
                End If
                If Q18_SidelitePanel_SideliteGlassSize IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", oQG, Q18_SidelitePanel_SideliteGlassSize)
                End If
                If Q20_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                Else
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", oQG, Q20_SidelitePanel_SideliteGlassFamily)
                End If
            End If

            ' Each sidelite answer field is filled only when its question was found.
            If Q14_SidelitePanel_SideliteStandardGlazingMethod IsNot Nothing Then
                QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q14_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q18_SidelitePanel_SideliteGlassSize IsNot Nothing Then
                QV18_SidelitePanel_SideliteGlassSizeAnswer = Q18_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            End If
            If Q20_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV20_SidelitePanel_SideliteGlassFamilyAnswer = Q20_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
#End Region


        ''' <summary>
        ''' The constructor assigns the window first, because every initializer returns early while
        ''' oWindow is Nothing. It then runs InitOtherFields and the five question initializers in
        ''' order.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitOtherFields()
            ' The five question initializers touch disjoint sets of fields, so their relative
            ' order does not affect the results.
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
        End Sub
    End Class

    ''' <summary>
    ''' Holds a grille application together with its GAI value, copied at construction time.
    ''' </summary>
    Private Class GrilleAppInfo_GAPF
        Public ga As AGrilleApp
        ''' <summary>
        ''' This value stays 0 when no grille application was supplied.
        ''' </summary>
        Public iGAI As Int32

#Region "Private InitOtherFields"
        <JitInPKCaching()>
        Private Sub InitOtherFields()

            ' With no grille application there is nothing to copy, and iGAI keeps its default of
            ' 0.
            If ga Is Nothing Then Return

            ' The value is read once here, so later changes to ga.GAI are not reflected in iGAI.
            Me.iGAI = ga.GAI
        End Sub
#End Region


        ''' <summary>
        ''' The constructor stores ga before calling InitOtherFields, which reads from it; reversing
        ''' these two steps would always leave iGAI at 0.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal ga As AGrilleApp)

            Me.ga = ga

            InitOtherFields()
        End Sub
    End Class

End Class
