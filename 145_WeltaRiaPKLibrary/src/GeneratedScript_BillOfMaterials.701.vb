' Builds per-window snapshots for the bill-of-materials script. Each nested WindowInfo class takes
' an AWindow, looks up a fixed set of questions in its Door Panel and Sidelite Panel groups, and
' copies their current answers into plain public fields. Lookups go to the window's own question
' groups first. Only questions still unresolved are then requested from the parent window through
' FindQuestion, so a child window picks up answers it does not carry itself. Each constructor
' stores the window and then runs its init methods in a set order, and each InitQuestions and
' InitDimensions method returns at once when the window is Nothing, leaving the fields at their
' declared defaults.
Imports WeltaRia.Interface
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV125
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        ''' <summary>
        ''' Stays -1 when neither this window nor its parent has the question, so readers should
        ''' treat -1 as "no value" rather than as a glass size.
        ''' </summary>
        Public QV7_DoorPanel_CustomDoorGlassSizeFloatValue As Single = -1.0!
        ''' <summary>
        ''' Overwritten in InitQuestions1 only when the Custom Door Glass Height question resolves,
        ''' either directly or through the parent; otherwise the -1 initializer stands.
        ''' </summary>
        Public QV8_DoorPanel_CustomDoorGlassHeightFloatValue As Single = -1.0!
        ''' <summary>
        ''' Filled by InitQuestions2 from the Sidelite Panel group, not the Door Panel group, so it
        ''' can resolve independently of the door values above.
        ''' </summary>
        Public QV9_SidelitePanel_SideliteCustomGlassSizeFloatValue As Single = -1.0!
        ''' <summary>
        ''' Same rule as the sidelite size value: -1 survives unless Sidelite Custom Glass Height is
        ''' found in this window or its parent.
        ''' </summary>
        Public QV10_SidelitePanel_SideliteCustomGlassHeightFloatValue As Single = -1.0!

        ''' <summary>
        ''' Resolves four Door Panel questions and snapshots them: glass size and slab style as
        ''' backend answer names, and the two custom dimensions as floats. It reads only oWindow, so
        ''' the constructor must assign that field first.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' When the window has no Door Panel group, the block below is skipped and all four
            ' questions depend entirely on the parent fallback.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
                Q5_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
                Q7_DoorPanel_CustomDoorGlassSizeFreeNumeric = Group1_DoorPanel.Questions("Custom Door Glass Size")
                Q8_DoorPanel_CustomDoorGlassHeightFreeNumeric = Group1_DoorPanel.Questions("Custom Door Glass Height")
            End If
            ' Each question is requested from the parent only if the direct lookup left it
            ' Nothing, so a question the window answers itself wins over the parent's copy.
            ' Example: if this window's Door Panel holds Glass Size but not Steel Slab Style, only
            ' Steel Slab Style is searched for in the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' g is passed to every FindQuestion call next to the question field and is not
                ' read afterward; one variable serves all four calls.
                Dim g As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q2_DoorPanel_GlassSize)
                If Q5_DoorPanel_SteelSlabStyle Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", g, Q5_DoorPanel_SteelSlabStyle)
                If Q7_DoorPanel_CustomDoorGlassSizeFreeNumeric Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Size", g, Q7_DoorPanel_CustomDoorGlassSizeFreeNumeric)
                If Q8_DoorPanel_CustomDoorGlassHeightFreeNumeric Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Height", g, Q8_DoorPanel_CustomDoorGlassHeightFreeNumeric)
            End If
            ' Answers are copied only for questions that resolved. The Single values and immutable
            ' strings are taken at this moment, so a later change to a question's answer does not
            ' show in these fields.
            If Q2_DoorPanel_GlassSize IsNot Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
            If Q5_DoorPanel_SteelSlabStyle IsNot Nothing Then QV5_DoorPanel_SteelSlabStyleAnswer = Q5_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            If Q7_DoorPanel_CustomDoorGlassSizeFreeNumeric IsNot Nothing Then QV7_DoorPanel_CustomDoorGlassSizeFloatValue = Q7_DoorPanel_CustomDoorGlassSizeFreeNumeric.CurrentFloatValue
            If Q8_DoorPanel_CustomDoorGlassHeightFreeNumeric IsNot Nothing Then QV8_DoorPanel_CustomDoorGlassHeightFloatValue = Q8_DoorPanel_CustomDoorGlassHeightFreeNumeric.CurrentFloatValue
        End Sub
        ''' <summary>
        ''' Mirrors InitQuestions1 for the Sidelite Panel group. The two methods write separate
        ''' fields, so one group can resolve directly while the other falls back to the parent or
        ''' stays empty.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' A missing Sidelite Panel group skips the direct lookups, and every sidelite question
            ' must then come from the parent.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
                Q6_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
                Q9_SidelitePanel_SideliteCustomGlassSizeFreeNumeric = Group3_SidelitePanel.Questions("Sidelite Custom Glass Size")
                Q10_SidelitePanel_SideliteCustomGlassHeightFreeNumeric = Group3_SidelitePanel.Questions("Sidelite Custom Glass Height")
            End If
            ' The same own-window-first rule applies: the parent is asked only for the fields
            ' still Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q4_SidelitePanel_SideliteGlassSize)
                If Q6_SidelitePanel_SteelSideliteStyle Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q6_SidelitePanel_SteelSideliteStyle)
                If Q9_SidelitePanel_SideliteCustomGlassSizeFreeNumeric Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Size", g, Q9_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)
                If Q10_SidelitePanel_SideliteCustomGlassHeightFreeNumeric Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Height", g, Q10_SidelitePanel_SideliteCustomGlassHeightFreeNumeric)
            End If
            If Q4_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            If Q6_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV6_SidelitePanel_SteelSideliteStyleAnswer = Q6_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            ' If Sidelite Custom Glass Size was found in neither place, this line is skipped and
            ' QV9 keeps -1.
            If Q9_SidelitePanel_SideliteCustomGlassSizeFreeNumeric IsNot Nothing Then QV9_SidelitePanel_SideliteCustomGlassSizeFloatValue = Q9_SidelitePanel_SideliteCustomGlassSizeFreeNumeric.CurrentFloatValue
            If Q10_SidelitePanel_SideliteCustomGlassHeightFreeNumeric IsNot Nothing Then QV10_SidelitePanel_SideliteCustomGlassHeightFloatValue = Q10_SidelitePanel_SideliteCustomGlassHeightFreeNumeric.CurrentFloatValue
        End Sub

        ''' <summary>
        ''' Stores the window before any lookup, because each InitQuestions method tests oWindow and
        ''' returns early when it is Nothing. InitOtherFields runs ahead of the door and sidelite
        ''' lookups.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the two glass-size answers, one per panel group, resolved with the same
    ''' own-group-then-parent rule.
    ''' </summary>
    Private Class WindowInfo_WNAIV126
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        ''' <summary>
        ''' Stays Nothing when Glass Size resolves neither in this window's Door Panel group nor
        ''' through the parent.
        ''' </summary>
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        ''' <summary>
        ''' Stays Nothing under the same conditions as the door answer, but for the Sidelite Panel
        ''' group's Sidelite Glass Size.
        ''' </summary>
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String

        ''' <summary>
        ''' Only Glass Size is resolved here, so the parent is consulted for at most one Door Panel
        ''' question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If
            ' The parent lookup runs only when the window has a parent and the direct lookup left
            ' the field Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q2_DoorPanel_GlassSize)
            End If
            ' A question that resolved but has no current answer still overwrites the field with
            ' whatever CurrentAnswerBackendName returns.
            If Q2_DoorPanel_GlassSize IsNot Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' A Nothing window leaves all three sidelite fields at Nothing.
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q4_SidelitePanel_SideliteGlassSize)
            End If
            If Q4_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' There is no InitOtherFields or InitDimensions step here. The two question methods must
        ''' still follow the oWindow assignment, or both would return immediately.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Performs the same lookups, field for field, as WindowInfo_WNAIV126: one glass-size answer
    ''' per panel group, with parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNAIV127
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Early return keeps every field at Nothing when constructed with a Nothing window.
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If
            ' Parent fallback applies only to Glass Size and only while the direct lookup left it
            ' Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q2_DoorPanel_GlassSize)
            End If
            If Q2_DoorPanel_GlassSize IsNot Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                ' Sidelite Glass Size is requested from the parent only when this window's own
                ' Sidelite Panel group did not supply it.
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q4_SidelitePanel_SideliteGlassSize)
            End If
            If Q4_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be assigned before the two lookups, because each of them returns
            ' early on a Nothing window.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Adds product types and a Panel Width dimension to eight panel questions, four from Door
    ''' Panel and four from Sidelite Panel. Its question numbering differs from WindowInfo_WNAIV125
    ''' even where the questions match.
    ''' </summary>
    Private Class WindowInfo_WNAIV128
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        Public oWindow As AWindow
        ''' <summary>
        ''' Assigned in InitOtherFields; when the window is Nothing it keeps its initializer, which
        ''' is the type's default value.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Read from BaseProductType at the same moment as iPType, so the two always come from the
        ''' same window.
        ''' </summary>
        Public iBasePType As ProductTypes = Nothing

        Public CFNotSet_AcI621Cac As Boolean = True
        Public CF_AcI621Cac As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As Question
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q6_DoorPanel_CustomDoorGlassSizeFreeNumeric As Question
        ''' <summary>
        ''' Holds -1 until InitQuestions1 resolves Custom Door Glass Size. WindowInfo_WNAIV125 keeps
        ''' the same question under Q7 rather than Q6.
        ''' </summary>
        Public QV6_DoorPanel_CustomDoorGlassSizeFloatValue As Single = -1.0!
        Public Q8_DoorPanel_SteelSlabStyle As Question
        Public QV8_DoorPanel_SteelSlabStyleAnswer As String
        Public Q10_DoorPanel_GlassSize As Question
        Public QV10_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassQuantity As Question
        Public QV4_SidelitePanel_SideliteGlassQuantityAnswer As String
        Public Q7_SidelitePanel_SideliteCustomGlassSizeFreeNumeric As Question
        ''' <summary>
        ''' Holds -1 unless Sidelite Custom Glass Size resolves in this window or its parent.
        ''' </summary>
        Public QV7_SidelitePanel_SideliteCustomGlassSizeFloatValue As Single = -1.0!
        Public Q9_SidelitePanel_SteelSideliteStyle As Question
        Public QV9_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q11_SidelitePanel_SideliteGlassSize As Question
        Public QV11_SidelitePanel_SideliteGlassSizeAnswer As String
        ''' <summary>
        ''' Looked up on this window only. Unlike the questions, the dimension gets no parent
        ''' fallback.
        ''' </summary>
        Public D5_PanelWidthFree As Dimension
        ''' <summary>
        ''' A value of -1 means Panel Width was not found on this window. Example: a window without
        ''' that dimension leaves this at -1, while its questions can still resolve through the
        ''' parent.
        ''' </summary>
        Public DV5_PanelWidthValue As Single = -1.0!

        ''' <summary>
        ''' Copies the product type and base product type once; both keep their defaults when the
        ''' window is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Resolves four Door Panel questions: glass quantity, slab style and glass size as backend
        ''' answer names, and the custom door glass size as a float.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' When the window has no Door Panel group, every one of the four questions must come
            ' from the parent.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
                Q6_DoorPanel_CustomDoorGlassSizeFreeNumeric = Group1_DoorPanel.Questions("Custom Door Glass Size")
                Q8_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
                Q10_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If
            ' Each FindQuestion call is guarded by its own Nothing test, so only the questions the
            ' window lacks are requested from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassQuantity Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", g, Q2_DoorPanel_GlassQuantity)
                If Q6_DoorPanel_CustomDoorGlassSizeFreeNumeric Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Size", g, Q6_DoorPanel_CustomDoorGlassSizeFreeNumeric)
                If Q8_DoorPanel_SteelSlabStyle Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", g, Q8_DoorPanel_SteelSlabStyle)
                If Q10_DoorPanel_GlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q10_DoorPanel_GlassSize)
            End If
            ' Fields of unresolved questions keep their initializers: Nothing for the answers and
            ' -1 for the custom size.
            If Q2_DoorPanel_GlassQuantity IsNot Nothing Then QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            If Q6_DoorPanel_CustomDoorGlassSizeFreeNumeric IsNot Nothing Then QV6_DoorPanel_CustomDoorGlassSizeFloatValue = Q6_DoorPanel_CustomDoorGlassSizeFreeNumeric.CurrentFloatValue
            If Q8_DoorPanel_SteelSlabStyle IsNot Nothing Then QV8_DoorPanel_SteelSlabStyleAnswer = Q8_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            If Q10_DoorPanel_GlassSize IsNot Nothing Then QV10_DoorPanel_GlassSizeAnswer = Q10_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Sidelite counterpart of InitQuestions1, covering quantity, custom size, style and glass
        ''' size.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' A window without a Sidelite Panel group falls back to the parent for all four
            ' sidelite questions.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassQuantity = Group3_SidelitePanel.Questions("Sidelite Glass Quantity")
                Q7_SidelitePanel_SideliteCustomGlassSizeFreeNumeric = Group3_SidelitePanel.Questions("Sidelite Custom Glass Size")
                Q9_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
                Q11_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            ' Parent lookups fill only the fields the direct group lookup left Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassQuantity Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", g, Q4_SidelitePanel_SideliteGlassQuantity)
                If Q7_SidelitePanel_SideliteCustomGlassSizeFreeNumeric Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Size", g, Q7_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)
                If Q9_SidelitePanel_SteelSideliteStyle Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q9_SidelitePanel_SteelSideliteStyle)
                If Q11_SidelitePanel_SideliteGlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q11_SidelitePanel_SideliteGlassSize)
            End If
            ' These are copies taken now; a later change to a sidelite answer does not update
            ' these fields.
            If Q4_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then QV4_SidelitePanel_SideliteGlassQuantityAnswer = Q4_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            If Q7_SidelitePanel_SideliteCustomGlassSizeFreeNumeric IsNot Nothing Then QV7_SidelitePanel_SideliteCustomGlassSizeFloatValue = Q7_SidelitePanel_SideliteCustomGlassSizeFreeNumeric.CurrentFloatValue
            If Q9_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV9_SidelitePanel_SteelSideliteStyleAnswer = Q9_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            If Q11_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV11_SidelitePanel_SideliteGlassSizeAnswer = Q11_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Unlike the question methods, this one searches only the window itself and never its
        ''' parent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Return

            ' FindDimension is given the dimension field directly, and the next line checks
            ' whether it was set.
            oWindow.FindDimension("Panel Width", D5_PanelWidthFree)
            ' The Value is copied only when the dimension was found; otherwise DV5 keeps -1.
            If D5_PanelWidthFree IsNot Nothing Then DV5_PanelWidthValue = D5_PanelWidthFree.Value
        End Sub

        ''' <summary>
        ''' Runs all four init steps after storing the window; each returns early when oWindow is
        ''' Nothing, leaving its fields at their defaults.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Another glass-size-only snapshot, with the same fields and lookups as WindowInfo_WNAIV126.
    ''' </summary>
    Private Class WindowInfo_WNAIV134
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Indexes the window's groups by name; a window without Door Panel leaves Glass Size
            ' to the parent fallback.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q2_DoorPanel_GlassSize)
            End If
            ' Filled only when Glass Size resolved through either lookup path.
            If Q2_DoorPanel_GlassSize IsNot Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q4_SidelitePanel_SideliteGlassSize)
            End If
            ' The sidelite answer is copied once here, at construction.
            If Q4_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be assigned before the lookups, because both methods return
            ' immediately on Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Resolves the two glass-size answers exactly as WindowInfo_WNAIV126 does, own group first and
    ''' then the parent.
    ''' </summary>
    Private Class WindowInfo_WNAIV135
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If
            ' The parent is consulted only when the window has one and the direct Glass Size
            ' lookup found nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q2_DoorPanel_GlassSize)
            End If
            If Q2_DoorPanel_GlassSize IsNot Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q4_SidelitePanel_SideliteGlassSize)
            End If
            ' An unresolved Sidelite Glass Size leaves this field at Nothing.
            If Q4_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same two-answer snapshot as WindowInfo_WNAIV126, resolved with the same fallback rule.
    ''' </summary>
    Private Class WindowInfo_WNAIV682
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Without a Door Panel group the direct lookup is skipped and Glass Size can only come
            ' from the parent.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", g, Q2_DoorPanel_GlassSize)
            End If
            If Q2_DoorPanel_GlassSize IsNot Nothing Then QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q4_SidelitePanel_SideliteGlassSize)
            End If
            ' The copy happens once, so the field reflects the answer at construction time.
            If Q4_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Assigning oWindow first lets both init methods run; with a Nothing window they leave
            ' every field at Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV683
        ' All explicitly named fields should generally be public, have initializers for
        ' the default values, and code should always only access values once your
        ' initialization code has completed.  In this way, you can avoid various
        ' concurrentcy issues that could otherwise crop up.
        Public oWindow As AWindow
        ''' <summary>
        ''' These six fields have no initializers, so each starts at Nothing until code assigns it;
        ''' a Nothing here cannot be told apart from a question that was never found.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String

    End Class

End Class
