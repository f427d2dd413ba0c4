' Defines small per-window snapshot classes nested in the bill-of-materials script. Each one takes
' an AWindow in its constructor and copies out the values its rules need: product type, base
' product type or configuration, and the current backend answer name of specific questions. The
' constructor stores oWindow first because every Init routine reads it, and each shown routine
' returns at once when it is Nothing, leaving fields at their defaults. Questions are looked up by
' group and question name in the window's own QuestionGroups, and any that come back Nothing are
' searched for on ParentWindow through FindQuestion. Values are read once at construction, so
' later edits to the window are not reflected.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV606

        ''' <summary>
        ''' Builds the snapshot by storing the window, then running the field and question setup
        ''' steps in a fixed order.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow is assigned first because the setup calls that follow read it.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of the executive-panel questions from the Door Panel and Sidelite Panel groups,
    ''' plus the window's product type. Each question has a Question field and a string field
    ''' holding its answer's backend name, and each group has its own QuestionGroup field.
    ''' </summary>
    Private Class WindowInfo_WNAIV602
        Public oWindow As AWindow
        ''' <summary>
        ''' Initializing with Nothing gives ProductTypes its default value, which the field keeps
        ''' when the window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_ExecutivePanel As Question
        ''' <summary>
        ''' Stays Nothing when the question is found on neither the window nor its parent, so
        ''' readers must allow for a missing answer.
        ''' </summary>
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteExecutivePanel As Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' The same guard opens every Init routine, so each routine stands on its own rather
            ' than relying on the constructor to have checked the window.
            If oWindow Is Nothing Then
                Return
            End If

            ' Copied once; a later change to the window's product type does not update this field.
            Me.iPType = Me.oWindow.ProductType
        End Sub
        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group is looked up on this window only. When the lookup returns Nothing, no
            ' question is read locally and every question of the group falls through to the parent
            ' search below.
            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")

            If Group1_DoorPanel IsNot Nothing Then
                ' A question found here wins, and the parent is then never consulted for it.
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            ' Without a parent window, a question missing locally stays Nothing and its answer
            ' field is left unset.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                ' qg is only an output slot for FindQuestion and is never copied to
                ' Group1_DoorPanel. That field therefore reflects only this window, even when the
                ' question comes from the parent.
                Dim qg As QuestionGroup = Nothing

                ' Example: a window whose Door Panel group lacks Executive Panel, under a parent
                ' that has it, ends with Q2 pointing at the parent's question and QV2 holding the
                ' parent's answer.
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", qg, Q2_DoorPanel_ExecutivePanel)
            End If
            ' The answer is read after both searches, so it comes from whichever source supplied
            ' the question.
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                Me.QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Uses the same local-then-parent search as InitQuestions1, applied to the Sidelite Panel
        ''' group. The two groups are resolved independently, so one question may come from the
        ''' parent while the other is local.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")

            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", qg, Q4_SidelitePanel_SideliteExecutivePanel)
            End If
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                Me.QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Order matters only in that oWindow must be set before the Init calls. The three steps
        ''' write separate fields and do not read each other's results.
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
    ''' Holds only the window and its product type; no questions are resolved.
    ''' </summary>
    Private Class WindowInfo_WNAIV661
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            Me.iPType = Me.oWindow.ProductType
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Extends the door and sidelite executive-panel snapshot with prestige moulding style and
    ''' installation questions, giving three questions per group.
    ''' </summary>
    Private Class WindowInfo_WNAIV596
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_ExecutivePanel As Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Q6_DoorPanel_PrestigeMouldingInstallation As Question
        Public QV6_DoorPanel_PrestigeMouldingInstallationAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteExecutivePanel As Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
        Public Q7_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String
        Public Q8_SidelitePanel_SidelitePrestigeMouldingInstallation As Question
        Public QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            Me.iPType = Me.oWindow.ProductType
        End Sub
        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' If Door Panel is absent here, all three door questions stay Nothing and go to the
            ' parent search.
            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")

            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
                Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions("Prestige Moulding Style")
                Q6_DoorPanel_PrestigeMouldingInstallation = Group1_DoorPanel.Questions("Prestige Moulding Installation")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                ' One qg slot is shared by the three FindQuestion calls below. Each call may
                ' overwrite it, and nothing reads it afterward.
                Dim qg As QuestionGroup = Nothing

                If Q2_DoorPanel_ExecutivePanel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", qg, Q2_DoorPanel_ExecutivePanel)
                ' Each question is checked on its own, so a group present locally but lacking one
                ' question sends only that question to the parent.
                If Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", qg, Q5_DoorPanel_PrestigeMouldingStyle)
                If Q6_DoorPanel_PrestigeMouldingInstallation Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Installation", qg, Q6_DoorPanel_PrestigeMouldingInstallation)
            End If
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                Me.QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
            ' Each answer is guarded separately, so a Nothing question leaves only its own answer
            ' field Nothing.
            If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                Me.QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
            If Q6_DoorPanel_PrestigeMouldingInstallation IsNot Nothing Then
                Me.QV6_DoorPanel_PrestigeMouldingInstallationAnswer = Q6_DoorPanel_PrestigeMouldingInstallation.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Sidelite questions are resolved after all door-panel ones, but neither set depends
            ' on the other.
            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")

            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
                Q7_SidelitePanel_SidelitePrestigeMouldingStyle = Group3_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
                Q8_SidelitePanel_SidelitePrestigeMouldingInstallation = Group3_SidelitePanel.Questions("Sidelite Prestige Moulding Installation")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                ' The parent search names the Sidelite Panel group, so a match in a differently
                ' named group on the parent is not picked up.
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", qg, Q4_SidelitePanel_SideliteExecutivePanel)
                If Q7_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", qg, Q7_SidelitePanel_SidelitePrestigeMouldingStyle)
                If Q8_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Installation", qg, Q8_SidelitePanel_SidelitePrestigeMouldingInstallation)
            End If
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                Me.QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
            If Q7_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                Me.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q7_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SidelitePrestigeMouldingInstallation IsNot Nothing Then
                Me.QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer = Q8_SidelitePanel_SidelitePrestigeMouldingInstallation.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Captures product type, base product type and product configuration, together with the
    ''' mulling construction method answer from the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNAIV517
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Both start at the default value given by Nothing and keep it when no window is supplied.
        ''' </summary>
        Public iBasePType As ProductTypes = Nothing
        Public iPConf As ProductConfigurations = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            Me.iPType = Me.oWindow.ProductType
            Me.iBasePType = Me.oWindow.BaseProductType
            Me.iPConf = Me.oWindow.ProductConfiguration
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                If Q2_UnitType_MullingConstructionMethod Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", qg, Q2_UnitType_MullingConstructionMethod)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                Me.QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Only one question routine runs because every question in this class belongs to the Unit
        ''' Type group.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Has no product-type fields; only the two Frame sill questions are resolved, so the
    ''' constructor calls just InitQuestions1.
    ''' </summary>
    Private Class WindowInfo_WNAIV666
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillExtendedtositbrickmould As Question
        Public QV2_Frame_SillExtendedtositbrickmouldAnswer As String
        Public Q3_Frame_SillExtensionLength As Question
        Public QV3_Frame_SillExtensionLengthAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The Frame group is looked up the same way as the panel groups, and its absence sends
            ' both sill questions to the parent search.
            Group1_Frame = Me.oWindow.QuestionGroups("Frame")

            If Group1_Frame IsNot Nothing Then
                ' The names are passed unchanged, so they must match the question text the window
                ' uses.
                Q2_Frame_SillExtendedtositbrickmould = Group1_Frame.Questions("Sill Extended to sit brickmould")
                Q3_Frame_SillExtensionLength = Group1_Frame.Questions("Sill Extension Length")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                If Q2_Frame_SillExtendedtositbrickmould Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", qg, Q2_Frame_SillExtendedtositbrickmould)
                If Q3_Frame_SillExtensionLength Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension Length", qg, Q3_Frame_SillExtensionLength)
            End If
            If Q2_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                Me.QV2_Frame_SillExtendedtositbrickmouldAnswer = Q2_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
            End If
            If Q3_Frame_SillExtensionLength IsNot Nothing Then
                ' The extension length is kept as the answer's backend name string, like every
                ' other answer here.
                Me.QV3_Frame_SillExtensionLengthAnswer = Q3_Frame_SillExtensionLength.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Stores the base product type as text rather than as a ProductTypes value, alongside three
    ''' Frame questions on jamb width, extension width and brickmould or nail fin.
    ''' </summary>
    Private Class WindowInfo_WNAIV802
        Public oWindow As AWindow
        Public sBasePType As String
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_BrickmouldorNailFin As Question
        Public QV4_Frame_BrickmouldorNailFinAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' ToString runs only after the Nothing check, so a missing window leaves sBasePType
            ' Nothing rather than failing.
            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = Me.oWindow.QuestionGroups("Frame")

            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                ' A parent search runs only for a Frame question the local group did not supply.
                If Q2_Frame_JambWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q3_Frame_OtherJambExtensionWidth)
                If Q4_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", qg, Q4_Frame_BrickmouldorNailFin)
            End If
            If Q2_Frame_JambWidth IsNot Nothing Then
                Me.QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then
                Me.QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Q4_Frame_BrickmouldorNailFin IsNot Nothing Then
                Me.QV4_Frame_BrickmouldorNailFinAnswer = Q4_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Resolves the same two jamb questions as WNAIV802, without the base product type or the
    ''' brickmould question.
    ''' </summary>
    Private Class WindowInfo_WNAIV984
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary>
        ''' Initializes all of the different question variables
        ''' used throughout the rules.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = Me.oWindow.QuestionGroups("Frame")

            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                If Q2_Frame_JambWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q3_Frame_OtherJambExtensionWidth)
            End If
            If Q2_Frame_JambWidth IsNot Nothing Then
                Me.QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then
                Me.QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Only question setup follows, so the window must be stored before it.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window and a Boolean pair. The constructor does no lookups, so both values
    ''' stay at their initial settings.
    ''' </summary>
    Private Class WindowInfo_WNAIV948
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True while its partner CF_IsFramePainted starts False, and nothing in this class
        ''' changes either one.
        ''' </summary>
        Public CFNotSet_IsFramePainted As Boolean = True
        Public CF_IsFramePainted As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Has the same shape as WNAIV948, with a Boolean pair for glass moulding paint.
    ''' </summary>
    Private Class WindowInfo_WNAIV947
        Public oWindow As AWindow
        Public CFNotSet_IsGlassMouldingPainted As Boolean = True
        Public CF_IsGlassMouldingPainted As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Has the same shape as WNAIV948, with a Boolean pair for the slab.
    ''' </summary>
    Private Class WindowInfo_WNAIV946
        Public oWindow As AWindow
        Public CFNotSet_IsSlabPainted As Boolean = True
        Public CF_IsSlabPainted As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Combines the base product type string, two Boolean pairs that the constructor leaves at
    ''' their initial values, and the Paint question from the Color / Finish group.
    ''' </summary>
    Private Class WindowInfo_WNAIV267
        Public oWindow As AWindow
        Public sBasePType As String
        Public CFNotSet_IsAnyWindowPainted As Boolean = True
        Public CF_IsAnyWindowPainted As Boolean
        Public CFNotSet_IsAnyWindowStained As Boolean = True
        Public CF_IsAnyWindowStained As Boolean
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' Converted to text once here; the string is what later reads see.
            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group name contains a slash with spaces around it and is passed exactly as
            ' written.
            Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")

            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                If Q2_ColorFinish_Paint Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qg, Q2_ColorFinish_Paint)
            End If
            If Q2_ColorFinish_Paint IsNot Nothing Then
                Me.QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Reads four Color / Finish questions (paint, exterior color, interior color and paint color),
    ''' each with local-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIV944
        Public oWindow As AWindow
        Public sBasePType As String
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_ExteriorColor As Question
        Public QV3_ColorFinish_ExteriorColorAnswer As String
        Public Q4_ColorFinish_InteriorColor As Question
        Public QV4_ColorFinish_InteriorColorAnswer As String
        Public Q5_ColorFinish_PaintColor As Question
        Public QV5_ColorFinish_PaintColorAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' Assigned only when a window exists; otherwise sBasePType stays Nothing.
            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")

            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                Q4_ColorFinish_InteriorColor = Group1_ColorFinish.Questions("Interior Color")
                Q5_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing

                ' The four parent searches reuse qg and run only for questions still Nothing after
                ' the local pass.
                If Q2_ColorFinish_Paint Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qg, Q2_ColorFinish_Paint)
                If Q3_ColorFinish_ExteriorColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qg, Q3_ColorFinish_ExteriorColor)
                If Q4_ColorFinish_InteriorColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", qg, Q4_ColorFinish_InteriorColor)
                If Q5_ColorFinish_PaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qg, Q5_ColorFinish_PaintColor)
            End If
            If Q2_ColorFinish_Paint IsNot Nothing Then
                Me.QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q3_ColorFinish_ExteriorColor IsNot Nothing Then
                Me.QV3_ColorFinish_ExteriorColorAnswer = Q3_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q4_ColorFinish_InteriorColor IsNot Nothing Then
                Me.QV4_ColorFinish_InteriorColorAnswer = Q4_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            ' A paint color answer is read even when the Paint answer is Nothing, since each
            ' answer is guarded only by its own question.
            If Q5_ColorFinish_PaintColor IsNot Nothing Then
                Me.QV5_ColorFinish_PaintColorAnswer = Q5_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV519
        ''' <summary>
        ''' Captures the same product type, base type and configuration values as WNAIV517,
        ''' alongside five Unit Type question slots covering mulling method, swing orientation,
        ''' venting and direct-set sidelite options.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_SwingOrientation As Question
        Public QV3_UnitType_SwingOrientationAnswer As String
        Public Q4_UnitType_ConfigurationOperationVenting As Question
        Public QV4_UnitType_ConfigurationOperationVentingAnswer As String
        Public Q5_UnitType_OperationVenting As Question
        Public QV5_UnitType_OperationVentingAnswer As String
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' Assigned only after the Nothing check, so without a window all three stay at their
            ' defaults.
            Me.iPType = Me.oWindow.ProductType
            Me.iBasePType = Me.oWindow.BaseProductType
            Me.iPConf = Me.oWindow.ProductConfiguration
        End Sub
    End Class

End Class
