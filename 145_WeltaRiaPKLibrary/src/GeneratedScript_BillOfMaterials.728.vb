' Nested helper classes copy the questionnaire state of a window, or of a grille application, into
' plain fields when they are constructed. Each constructor stores its source object and then calls
' its Init methods in a fixed order. Most Init methods work in three steps. First they look up a
' question group and its questions by literal name on the window itself. Next they ask the parent
' window's FindQuestion for any question still Nothing. Last they copy each found question's
' CurrentAnswerBackendName into a paired string field. Unresolved questions and answers keep their
' default Nothing.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV752
        ''' <summary>
        ''' Resolves the three Base Color questions with the three-step lookup. For example, if this
        ''' window's Base Color group holds Base Color and Exterior Aluminum Base Color but not
        ''' Interior Aluminum Base Color, only the parent search for the interior question runs, and
        ''' QV26 receives the parent's answer.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            ' Without a window there is nothing to query, so every question, group and answer
            ' field this method handles keeps whatever value it already had.
            If oWindow Is Nothing Then Exit Sub

            ' The group field is assigned on every call. The question lookups inside the If run
            ' only when the group came back non-Nothing; otherwise all three questions are left to
            ' the parent search.
            Group6_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group6_BaseColor IsNot Nothing Then
                Q7_BaseColor_BaseColor = Group6_BaseColor.Questions("Base Color")
                Q8_BaseColor_ExteriorAluminumBaseColor = Group6_BaseColor.Questions("Exterior Aluminum Base Color")
                Q26_BaseColor_InteriorAluminumBaseColor = Group6_BaseColor.Questions("Interior Aluminum Base Color")
            End If

            ' The fallback applies only to a window that has a parent. On a top-level window, a
            ' question missing from its own group stays Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This single variable is passed to every FindQuestion call in the block and is
                ' not reset between calls.
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' Each search is guarded so that a question already found in the window's own
                ' group is never replaced by the parent's question of the same name.
                If Q7_BaseColor_BaseColor Is Nothing Then
                    ' The question field is passed as the last argument so the search can fill it.
                    ' The null checks further down cover a search that finds nothing.
                    oWindow.ParentWindow.FindQuestion("Base Color","Base Color", ParentGroupSearch, Q7_BaseColor_BaseColor)
                End If
                If Q8_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Exterior Aluminum Base Color", ParentGroupSearch, Q8_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q26_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Interior Aluminum Base Color", ParentGroupSearch, Q26_BaseColor_InteriorAluminumBaseColor)
                End If
            End If

            ' Answers are copied only for questions that were found. A missing question leaves its
            ' answer string at Nothing, not an empty string, so downstream checks should test for
            ' Nothing.
            If Q7_BaseColor_BaseColor IsNot Nothing Then
                QV7_BaseColor_BaseColorAnswer = Q7_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q8_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV8_BaseColor_ExteriorAluminumBaseColorAnswer = Q8_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q26_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV26_BaseColor_InteriorAluminumBaseColorAnswer = Q26_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the five Frame questions with the same three steps. For example, if the
        ''' window's Frame group holds Base Jamb Depth, Complete Door and Exterior Frame Material,
        ''' the parent block makes exactly two FindQuestion calls: Interior Frame Material and
        ''' Brickmould or Nail Fin.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub

            ' The group and question names are literal keys, and the parent searches below repeat
            ' the same strings. Renaming a key means changing both the indexer call and the
            ' matching FindQuestion call.
            Group10_Frame = oWindow.QuestionGroups("Frame")
            If Group10_Frame IsNot Nothing Then
                Q11_Frame_BaseJambDepth = Group10_Frame.Questions("Base Jamb Depth")
                Q17_Frame_InteriorFrameMaterial = Group10_Frame.Questions("Interior Frame Material")
                Q18_Frame_BrickmouldorNailFin = Group10_Frame.Questions("Brickmould or Nail Fin")
                Q27_Frame_CompleteDoor = Group10_Frame.Questions("Complete Door")
                Q30_Frame_ExteriorFrameMaterial = Group10_Frame.Questions("Exterior Frame Material")
            End If

            ' Same parent fallback. It is limited to questions still Nothing after the own-group
            ' lookup, so questions found locally cost no search.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                If Q11_Frame_BaseJambDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame","Base Jamb Depth", ParentGroupSearch, Q11_Frame_BaseJambDepth)
                End If
                If Q17_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame","Interior Frame Material", ParentGroupSearch, Q17_Frame_InteriorFrameMaterial)
                End If
                If Q18_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame","Brickmould or Nail Fin", ParentGroupSearch, Q18_Frame_BrickmouldorNailFin)
                End If
                If Q27_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame","Complete Door", ParentGroupSearch, Q27_Frame_CompleteDoor)
                End If
                If Q30_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame","Exterior Frame Material", ParentGroupSearch, Q30_Frame_ExteriorFrameMaterial)
                End If
            End If

            ' Each answer is copied independently of the others. A found Base Jamb Depth with an
            ' unfound Complete Door gives a filled QV11 and a Nothing QV27.
            If Q11_Frame_BaseJambDepth IsNot Nothing Then
                QV11_Frame_BaseJambDepthAnswer = Q11_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If Q17_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV17_Frame_InteriorFrameMaterialAnswer = Q17_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Q18_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV18_Frame_BrickmouldorNailFinAnswer = Q18_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Q27_Frame_CompleteDoor IsNot Nothing Then
                QV27_Frame_CompleteDoorAnswer = Q27_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
            If Q30_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV30_Frame_ExteriorFrameMaterialAnswer = Q30_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the four Glass questions with the same three steps. The exterior and interior
        ''' panel glass types are separate questions with separate answer fields.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then Exit Sub

            ' A window without a Glass group skips straight to the parent search for all four
            ' questions, provided it has a parent.
            Group12_Glass = oWindow.QuestionGroups("Glass")
            If Group12_Glass IsNot Nothing Then
                Q13_Glass_GlazingMethod = Group12_Glass.Questions("Glazing Method")
                Q14_Glass_GlassType = Group12_Glass.Questions("Glass Type")
                Q28_Glass_ExteriorPanelGlassType = Group12_Glass.Questions("Exterior Panel Glass Type")
                Q29_Glass_InteriorPanelGlassType = Group12_Glass.Questions("Interior Panel Glass Type")
            End If

            ' Only the Glass questions still Nothing are looked up on the parent, using the group
            ' name Glass and the same question names as above.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                If Q13_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass","Glazing Method", ParentGroupSearch, Q13_Glass_GlazingMethod)
                End If
                If Q14_Glass_GlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass","Glass Type", ParentGroupSearch, Q14_Glass_GlassType)
                End If
                If Q28_Glass_ExteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass","Exterior Panel Glass Type", ParentGroupSearch, Q28_Glass_ExteriorPanelGlassType)
                End If
                If Q29_Glass_InteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass","Interior Panel Glass Type", ParentGroupSearch, Q29_Glass_InteriorPanelGlassType)
                End If
            End If

            ' The answer strings are taken at this moment. A later change to a question's answer
            ' is not copied into these fields by this method.
            If Q13_Glass_GlazingMethod IsNot Nothing Then
                QV13_Glass_GlazingMethodAnswer = Q13_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            If Q14_Glass_GlassType IsNot Nothing Then
                QV14_Glass_GlassTypeAnswer = Q14_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Q28_Glass_ExteriorPanelGlassType IsNot Nothing Then
                QV28_Glass_ExteriorPanelGlassTypeAnswer = Q28_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Q29_Glass_InteriorPanelGlassType IsNot Nothing Then
                QV29_Glass_InteriorPanelGlassTypeAnswer = Q29_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the three Screen questions with the same three steps: own group first, parent
        ''' window second, answer copy last.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then Exit Sub

            ' If Screen is missing here and the window has no parent, the three Screen questions
            ' and their answers all remain Nothing.
            Group20_Screen = oWindow.QuestionGroups("Screen")
            If Group20_Screen IsNot Nothing Then
                Q21_Screen_ScreenOption = Group20_Screen.Questions("Screen Option")
                Q22_Screen_ScreenInstallation = Group20_Screen.Questions("Screen Installation")
                Q23_Screen_ScreenSide = Group20_Screen.Questions("Screen Side")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' Each of the three guards is checked separately. With none of the Screen
                ' questions found locally, up to three parent searches run in the order Option,
                ' Installation, Side.
                If Q21_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen","Screen Option", ParentGroupSearch, Q21_Screen_ScreenOption)
                End If
                If Q22_Screen_ScreenInstallation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen","Screen Installation", ParentGroupSearch, Q22_Screen_ScreenInstallation)
                End If
                If Q23_Screen_ScreenSide Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen","Screen Side", ParentGroupSearch, Q23_Screen_ScreenSide)
                End If
            End If

            ' Screen answers are copied only for questions that now exist, whether they came from
            ' this window or its parent.
            If Q21_Screen_ScreenOption IsNot Nothing Then
                QV21_Screen_ScreenOptionAnswer = Q21_Screen_ScreenOption.CurrentAnswerBackendName
            End If
            If Q22_Screen_ScreenInstallation IsNot Nothing Then
                QV22_Screen_ScreenInstallationAnswer = Q22_Screen_ScreenInstallation.CurrentAnswerBackendName
            End If
            If Q23_Screen_ScreenSide IsNot Nothing Then
                QV23_Screen_ScreenSideAnswer = Q23_Screen_ScreenSide.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The three steps reduced to the single Lock Type question in the Hardware group.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions7()
            If oWindow Is Nothing Then Exit Sub

            Group24_Hardware = oWindow.QuestionGroups("Hardware")
            If Group24_Hardware IsNot Nothing Then
                Q25_Hardware_LockType = Group24_Hardware.Questions("Lock Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' The search variable is still declared here even though at most one search runs
                ' in this block.
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                If Q25_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware","Lock Type", ParentGroupSearch, Q25_Hardware_LockType)
                End If
            End If

            ' QV25 stays Nothing when Lock Type exists neither in this window nor through the
            ' parent search.
            If Q25_Hardware_LockType IsNot Nothing Then
                QV25_Hardware_LockTypeAnswer = Q25_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Reads the Call Height dimension from this window only. Unlike the questions, dimensions
        ''' have no parent-window fallback.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            ' D32_CallHeightFree is passed to be filled by FindDimension. The following check
            ' keeps DV32 unchanged when no dimension comes back.
            oWindow.FindDimension("Call Height", D32_CallHeightFree)
            If D32_CallHeightFree IsNot Nothing Then
                DV32_CallHeightValue = D32_CallHeightFree.Value
            End If
        End Sub

        ''' <summary>
        ''' Assigns oWindow before any Init call, because InitQuestions3 to InitQuestions7 and
        ''' InitDimensions each return immediately when oWindow is Nothing. The Init calls then run
        ''' other fields first, question groups one to seven next and dimensions last.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitQuestions7()
            InitDimensions()
        End Sub

    End Class

    ''' <summary>
    ''' Holds one grille application, its GAI value and the Paint Grilles and Grille Color
    ''' questions, each with the backend name of its current answer.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIV752
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer

        Public Q15_ga_PaintGrilles As WeltaRia.Question
        Public QV15_ga_PaintGrillesAnswer As String
        Public Q16_ga_GrilleColor As WeltaRia.Question
        Public QV16_ga_GrilleColorAnswer As String

        ''' <summary>
        ''' Copies the grille application's GAI into iGAI. With no grille application, iGAI stays at
        ''' 0.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub

            iGAI = ga.GAI
        End Sub

        ''' <summary>
        ''' Grille questions are looked up by name directly on the grille application, with no
        ''' question group and no parent fallback. A question ga does not have stays Nothing
        ''' together with its answer.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub

            Q15_ga_PaintGrilles = ga.Questions("Paint Grilles")
            Q16_ga_GrilleColor = ga.Questions("Grille Color")

            ' Each answer is copied only when its question was found, so a missing Grille Color
            ' leaves QV16 at Nothing while QV15 can still be filled.
            If Q15_ga_PaintGrilles IsNot Nothing Then
                QV15_ga_PaintGrillesAnswer = Q15_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Q16_ga_GrilleColor IsNot Nothing Then
                QV16_ga_GrilleColorAnswer = Q16_ga_GrilleColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' ga is stored first because both Init methods exit at once when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' A minimal window record holding only the Assembly question from the Unit Type group,
    ''' resolved from the window or, failing that, its parent.
    ''' </summary>
    Private Class WindowInfo_WNAIV832
        Public oWindow As WeltaRia.AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_Assembly As WeltaRia.Question
        Public QV2_UnitType_AssemblyAnswer As String

        ''' <summary>
        ''' Uses the same three steps as the larger window records: the window's own Unit Type
        ''' group, then the parent's FindQuestion, then the answer copy.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' The parent is searched only when the window's own Unit Type group did not yield
                ' Assembly, which includes the case where the group itself is missing.
                If Q2_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type","Assembly", ParentGroupSearch, Q2_UnitType_Assembly)
                End If
            End If

            ' QV2 receives the answer of whichever Assembly question was found, local or
            ' inherited.
            If Q2_UnitType_Assembly IsNot Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be set before InitQuestions1, which returns immediately without it.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Window record holding the series ID, the product type and the Operating Panel (Exterior
    ''' View) question from Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNAIV1108
        Public oWindow As WeltaRia.AWindow

        Public iSeriesID As Integer
        ''' <summary>
        ''' InitOtherFields overwrites this field only when a window is present, so a record built
        ''' without a window reports ProductTypes.NotSet and a series ID of 0.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = ProductTypes.NotSet
        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies SeriesID and ProductType straight from the window, with no parent lookup for
        ''' either value.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves Operating Panel (Exterior View) with the three steps. The parentheses and
        ''' spaces are part of the key and must match exactly.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' The parent search uses the same group and question strings as the indexer lookup
                ' above.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type","Operating Panel (Exterior View)", ParentGroupSearch, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If

            ' The answer field is filled only when the question was found locally or on the
            ' parent.
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 set disjoint fields. Both need oWindow already
        ''' assigned, since each returns at once when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Declares the same fields and lookups as WindowInfo_WNAIV1108 under a separate type, so a
    ''' change to one is not carried over to the other.
    ''' </summary>
    Private Class WindowInfo_WNAIV1109
        Public oWindow As WeltaRia.AWindow

        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts at NotSet and is replaced by the window's ProductType only when a window is
        ''' supplied.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = ProductTypes.NotSet
        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies the window's SeriesID and ProductType. Without a window the defaults 0 and NotSet
        ''' remain.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Same Unit Type lookup as in WindowInfo_WNAIV1108: own group, then parent, then the
        ''' answer copy.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' Parent fallback for the operating panel question, taken only when the own-group
                ' lookup left it Nothing.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type","Operating Panel (Exterior View)", ParentGroupSearch, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window before the two Init calls, which both depend on it.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Window record spanning two groups. Base Color supplies the exterior aluminum and base
    ''' colors, and Color / Finish supplies paint and exterior colors. Each group is handled by its
    ''' own Init method.
    ''' </summary>
    Private Class WindowInfo_WNAIV889
        Public oWindow As WeltaRia.AWindow

        Public Group1_BaseColor As WeltaRia.QuestionGroup

        Public Q2_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q6_BaseColor_BaseColor As WeltaRia.Question
        Public QV6_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Holds the window's own Color / Finish group. Questions found through the parent do not
        ''' change this field.
        ''' </summary>
        Public Group3_ColorFinish As WeltaRia.QuestionGroup

        Public Q4_ColorFinish_PaintColor As WeltaRia.Question
        Public QV4_ColorFinish_PaintColorAnswer As String
        Public Q5_ColorFinish_ExteriorColor As WeltaRia.Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String

        ''' <summary>
        ''' Resolves the two Base Color questions with the three steps. The field numbering (Q2, Q6)
        ''' does not follow the lookup order.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q6_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' Each Base Color question falls back to the parent on its own, so one can come
                ' from this window and the other from the parent.
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Exterior Aluminum Base Color", ParentGroupSearch, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q6_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Base Color", ParentGroupSearch, Q6_BaseColor_BaseColor)
                End If
            End If

            ' An answer is copied only for a question that was found. The other answer string
            ' remains Nothing.
            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q6_BaseColor_BaseColor IsNot Nothing Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Color / Finish questions. The group name contains spaces and a slash that
        ''' must match exactly, both here and in the parent searches.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q5_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' Paint Color and Exterior Color are searched on the parent separately, each only
                ' if the window's own group did not provide it.
                If Q4_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish","Paint Color", ParentGroupSearch, Q4_ColorFinish_PaintColor)
                End If
                If Q5_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish","Exterior Color", ParentGroupSearch, Q5_ColorFinish_ExteriorColor)
                End If
            End If

            ' For example, with Paint Color found and Exterior Color found nowhere, QV4 is filled
            ' and QV5 stays Nothing.
            If Q4_ColorFinish_PaintColor IsNot Nothing Then
                QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
                QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Base Color is resolved before Color / Finish, but the two methods set separate fields,
        ''' so neither depends on the other's result.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Declares the same fields and the same two-group lookup as WindowInfo_WNAIV889 under a
    ''' separate type.
    ''' </summary>
    Private Class WindowInfo_WNAIV890
        Public oWindow As WeltaRia.AWindow
        Public Group1_BaseColor As WeltaRia.QuestionGroup

        Public Q2_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q6_BaseColor_BaseColor As WeltaRia.Question
        Public QV6_BaseColor_BaseColorAnswer As String

        Public Group3_ColorFinish As WeltaRia.QuestionGroup

        Public Q4_ColorFinish_PaintColor As WeltaRia.Question
        Public QV4_ColorFinish_PaintColorAnswer As String
        Public Q5_ColorFinish_ExteriorColor As WeltaRia.Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String

        ''' <summary>
        ''' Base Color lookup identical to WindowInfo_WNAIV889: own group, parent fallback, then
        ''' answer copy.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q6_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' Only questions still Nothing after the own-group lookup are searched for on the
                ' parent.
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Exterior Aluminum Base Color", ParentGroupSearch, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q6_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Base Color", ParentGroupSearch, Q6_BaseColor_BaseColor)
                End If
            End If

            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q6_BaseColor_BaseColor IsNot Nothing Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Color / Finish lookup for Paint Color and Exterior Color, with the same parent fallback.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q5_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                If Q4_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish","Paint Color", ParentGroupSearch, Q4_ColorFinish_PaintColor)
                End If
                If Q5_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish","Exterior Color", ParentGroupSearch, Q5_ColorFinish_ExteriorColor)
                End If
            End If

            ' Answers are copied only for questions that were found, leaving the rest at Nothing.
            If Q4_ColorFinish_PaintColor IsNot Nothing Then
                QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
                QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Sets the window before running the Base Color and then the Color / Finish lookups.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV888
        ''' <summary>
        ''' Source window for this record. The Init methods below return immediately when it is
        ''' Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow

        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup

        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q5_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV5_BaseColor_ExteriorAluminumBaseColorAnswer As String

        Public Group3_ColorFinish As WeltaRia.QuestionGroup

        Public Q4_ColorFinish_Paint As WeltaRia.Question
        Public QV4_ColorFinish_PaintAnswer As String

        Public Group6_UnitType As WeltaRia.QuestionGroup

        Public Q7_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV7_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies the window's SeriesID and BaseProductType. Nothing is assigned when there is no
        ''' window, so iSeriesID stays 0.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Resolves Base Color and Exterior Aluminum Base Color from the Base Color group, falling
        ''' back to the parent window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q5_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' Each guard protects a locally found question from being replaced by the parent's
                ' question of the same name.
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Base Color", ParentGroupSearch, Q2_BaseColor_BaseColor)
                End If
                If Q5_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color","Exterior Aluminum Base Color", ParentGroupSearch, Q5_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If

            ' The answer strings hold the backend names of whichever questions were found, local
            ' or inherited.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q5_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV5_BaseColor_ExteriorAluminumBaseColorAnswer = Q5_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Color / Finish group. Here the question key is Paint, unlike the Paint
        ''' Color key that WindowInfo_WNAIV889 and WindowInfo_WNAIV890 use under the same group
        ''' name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentGroupSearch As WeltaRia.QuestionGroup = Nothing

                ' The parent is searched for Paint under Color / Finish only when the window's own
                ' group did not provide it.
                If Q4_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish","Paint", ParentGroupSearch, Q4_ColorFinish_Paint)
                End If
            End If

            ' QV4 stays Nothing if Paint was found neither locally nor on the parent.
            If Q4_ColorFinish_Paint IsNot Nothing Then
                QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub

    End Class

End Class
