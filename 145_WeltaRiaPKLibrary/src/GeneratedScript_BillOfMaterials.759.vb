' Snapshot classes for bill-of-materials scripts: each nested WindowInfo class takes one AWindow
' and, in its constructor, copies the window properties and configurator answers it needs into
' public fields. Each question is looked up by group name and question name on the window itself
' first. If the window has a ParentWindow and the question is still missing, the lookup is
' repeated there through FindQuestion. Each resolved question's current answer, usually its
' backend name and in one case a float value, is then cached beside it. Other code reads the
' fields instead of querying the window again, and a field whose lookup fails keeps its default
' value.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PKLibrary.NonCS_BillOfMaterials
    ''' <summary>
    ''' Per-window snapshot holding the series ID, one cached Boolean flag pair, and four question
    ''' groups with their questions and answers. All of it is filled once by the constructor.
    ''' </summary>
    Private Class WindowInfo_WNPC66
        ''' <summary>
        ''' Source window for every lookup. It must be assigned before any Init method runs, because
        ''' each of them returns at once when it is Nothing and leaves its fields at their defaults.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The CFNotSet_ flag starts True and its CF_ partner starts False by default. Neither is
        ''' written by this class, so code elsewhere in the outer class reads and sets the pair
        ''' through these public fields.
        ''' </summary>
        Public CFNotSet_IsClientA9615 As Boolean = True
        Public CF_IsClientA9615 As Boolean
        ''' <summary>
        ''' Fields come in sets: GroupN holds the window's own group, QN the question found in it or
        ''' in the parent, and QVN the cached answer text. QVN stays Nothing when QN cannot be
        ''' resolved.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_BaseColor As Question
        Public QV4_BaseColor_BaseColorAnswer As String
        Public Q5_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV5_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q12_BaseColor_InteriorAluminumBaseColor As Question
        Public QV12_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group6_ColorFinish As QuestionGroup
        Public Q7_ColorFinish_Paint As Question
        Public QV7_ColorFinish_PaintAnswer As String
        Public Q8_ColorFinish_ExteriorColor As Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q9_ColorFinish_PaintColor As Question
        Public QV9_ColorFinish_PaintColorAnswer As String
        Public Group10_Screen As QuestionGroup
        Public Q11_Screen_SliderScreenColor As Question
        Public QV11_Screen_SliderScreenColorAnswer As String
        ''' <summary>
        ''' Copies the series ID from the window. With no window, iSeriesID stays 0.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves "Product Branding" in the "Unit Type" group, falling back to the parent window,
        ''' then caches its answer's backend name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            ' A missing group leaves the question Nothing here, so the parent fallback below gets
            ' a chance to supply it.
            If Me.Group1_UnitType IsNot Nothing Then
                Me.Q2_UnitType_ProductBranding = Me.Group1_UnitType.Questions("Product Branding")
            End If
            ' The parent is consulted only when the window's own group did not yield the question.
            ' A question found locally is therefore never replaced by the parent's.
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' Receives the group the parent lookup produces. Only the question, passed as the
                ' last argument, is kept; Group1_UnitType keeps whatever the window itself
                ' returned, possibly Nothing.
                Dim q1NullGroup As QuestionGroup = Nothing
                If Me.Q2_UnitType_ProductBranding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", q1NullGroup, Me.Q2_UnitType_ProductBranding)
                End If
            End If
            ' Reached whether the question came from this window, from the parent, or from
            ' neither. In the last case the answer field keeps its default Nothing.
            If Me.Q2_UnitType_ProductBranding IsNot Nothing Then
                Me.QV2_UnitType_ProductBrandingAnswer = Me.Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves three questions from the "Base Color" group. Example: a window without that
        ''' group but whose parent has it gets Group3_BaseColor = Nothing, while Q4, Q5 and Q12 can
        ''' still be filled from the parent. Their answers are then cached from there.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group3_BaseColor = oWindow.QuestionGroups("Base Color")
            If Me.Group3_BaseColor IsNot Nothing Then
                Me.Q4_BaseColor_BaseColor = Me.Group3_BaseColor.Questions("Base Color")
                Me.Q5_BaseColor_ExteriorAluminumBaseColor = Me.Group3_BaseColor.Questions("Exterior Aluminum Base Color")
                Me.Q12_BaseColor_InteriorAluminumBaseColor = Me.Group3_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' One local is passed to all three parent lookups in turn, and its content is
                ' never read after them.
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q4_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", q2NullGroup, Me.Q4_BaseColor_BaseColor)
                End If
                ' Each question is checked separately, so a group that has only some of the three
                ' questions takes just the missing ones from the parent.
                If Me.Q5_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", q2NullGroup, Me.Q5_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Me.Q12_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", q2NullGroup, Me.Q12_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' Each answer is cached only when its own question resolved, so one missing question
            ' does not block the others.
            If Me.Q4_BaseColor_BaseColor IsNot Nothing Then
                Me.QV4_BaseColor_BaseColorAnswer = Me.Q4_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Me.Q5_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                Me.QV5_BaseColor_ExteriorAluminumBaseColorAnswer = Me.Q5_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Me.Q12_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                Me.QV12_BaseColor_InteriorAluminumBaseColorAnswer = Me.Q12_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same lookup pattern for the "Color / Finish" group and its "Paint", "Exterior Color" and
        ''' "Paint Color" questions.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group6_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")
            If Me.Group6_ColorFinish IsNot Nothing Then
                Me.Q7_ColorFinish_Paint = Me.Group6_ColorFinish.Questions("Paint")
                Me.Q8_ColorFinish_ExteriorColor = Me.Group6_ColorFinish.Questions("Exterior Color")
                Me.Q9_ColorFinish_PaintColor = Me.Group6_ColorFinish.Questions("Paint Color")
            End If
            ' The parent fallback runs per question, only for those still Nothing after the local
            ' lookup.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim q3NullGroup As QuestionGroup = Nothing
                If Me.Q7_ColorFinish_Paint Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", q3NullGroup, Me.Q7_ColorFinish_Paint)
                End If
                If Me.Q8_ColorFinish_ExteriorColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", q3NullGroup, Me.Q8_ColorFinish_ExteriorColor)
                End If
                If Me.Q9_ColorFinish_PaintColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", q3NullGroup, Me.Q9_ColorFinish_PaintColor)
                End If
            End If
            If Me.Q7_ColorFinish_Paint IsNot Nothing Then
                Me.QV7_ColorFinish_PaintAnswer = Me.Q7_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Me.Q8_ColorFinish_ExteriorColor IsNot Nothing Then
                Me.QV8_ColorFinish_ExteriorColorAnswer = Me.Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Me.Q9_ColorFinish_PaintColor IsNot Nothing Then
                Me.QV9_ColorFinish_PaintColorAnswer = Me.Q9_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the slider screen colour question of the "Screen" group.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group10_Screen = Me.oWindow.QuestionGroups("Screen")
            If Me.Group10_Screen IsNot Nothing Then
                ' Lookup keys are used exactly as written, including the trailing space. The same
                ' text is repeated in the parent lookup below, so both places must change
                ' together.
                Me.Q11_Screen_SliderScreenColor = Me.Group10_Screen.Questions("Slider Screen Color ")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim q4NullGroup As QuestionGroup = Nothing
                If Me.Q11_Screen_SliderScreenColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", q4NullGroup, Me.Q11_Screen_SliderScreenColor)
                End If
            End If
            If Me.Q11_Screen_SliderScreenColor IsNot Nothing Then
                Me.QV11_Screen_SliderScreenColorAnswer = Me.Q11_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window first, then runs every initializer. Each Init method reads only
        ''' oWindow and writes its own fields, so their relative order does not change the result.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
            Me.InitQuestions4()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot for the "Frame" weatherstrip colour and the "Unit Type" swing orientation, plus two
    ''' cached Boolean flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNPC71
        Public oWindow As AWindow
        ''' <summary>
        ''' Two flag pairs, each made of a not-set marker that starts True and a value that defaults
        ''' to False. This class never assigns them.
        ''' </summary>
        Public CFNotSet_AcI432Clt As Boolean = True
        Public CF_AcI432Clt As Boolean
        Public CFNotSet_AcI432Crt As Boolean = True
        Public CF_AcI432Crt As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_SwingOrientation As Question
        Public QV4_UnitType_SwingOrientationAnswer As String
        ''' <summary>
        ''' Resolves "Weatherstrip Color" in "Frame" locally, otherwise from the parent, and caches
        ''' the answer's backend name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_WeatherstripColor = Me.Group1_Frame.Questions("Weatherstrip Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q2_Frame_WeatherstripColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", q2NullGroup, Me.Q2_Frame_WeatherstripColor)
                End If
            End If
            If Me.Q2_Frame_WeatherstripColor IsNot Nothing Then
                Me.QV2_Frame_WeatherstripColorAnswer = Me.Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Swing Orientation" in "Unit Type" the same way. The group field stays Nothing
        ''' when the question comes only from the parent.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Me.Group3_UnitType IsNot Nothing Then
                Me.Q4_UnitType_SwingOrientation = Me.Group3_UnitType.Questions("Swing Orientation")
            End If
            ' The fallback is skipped for a top-level window, which leaves the question Nothing
            ' when it is not local.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim q3NullGroup As QuestionGroup = Nothing
                If Me.Q4_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", q3NullGroup, Me.Q4_UnitType_SwingOrientation)
                End If
            End If
            If Me.Q4_UnitType_SwingOrientation IsNot Nothing Then
                Me.QV4_UnitType_SwingOrientationAnswer = Me.Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' With a Nothing window, both Init methods return at once and every question and answer
        ''' field stays Nothing.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of door-panel and sidelite-panel slab and moulding style answers, plus four cached
    ''' Boolean flag pairs. The question numbers interleave across the two groups: the door panel
    ''' uses Q2, Q5 and Q7, and the sidelite panel uses Q4, Q6 and Q8.
    ''' </summary>
    Private Class WindowInfo_WNPC79
        Public oWindow As AWindow
        ''' <summary>
        ''' Four flag pairs, each with a not-set marker starting True and a value defaulting to
        ''' False. None is assigned in this class.
        ''' </summary>
        Public CFNotSet_IsSlabInTrackPoint As Boolean = True
        Public CF_IsSlabInTrackPoint As Boolean
        Public CFNotSet_AcI959Cpto As Boolean = True
        Public CF_AcI959Cpto As Boolean
        Public CFNotSet_isQuestVisibleDoorPanelPrestigeMouldingStyle As Boolean = True
        Public CF_isQuestVisibleDoorPanelPrestigeMouldingStyle As Boolean
        Public CFNotSet_A11I554C84 As Boolean = True
        Public CF_A11I554C84 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_CustomSlabMadeToOrder As Question
        Public QV2_DoorPanel_CustomSlabMadeToOrderAnswer As String
        Public Q5_DoorPanel_SteelSlabStyle As Question
        Public QV5_DoorPanel_SteelSlabStyleAnswer As String
        Public Q7_DoorPanel_PrestigeMouldingStyle As Question
        Public QV7_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
        Public QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
        Public Q6_SidelitePanel_SteelSideliteStyle As Question
        Public QV6_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q8_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String
        ''' <summary>
        ''' Resolves the three "Door Panel" questions, filling any missing one from the parent
        ''' window, and caches each answer's backend name independently.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Me.Group1_DoorPanel IsNot Nothing Then
                Me.Q2_DoorPanel_CustomSlabMadeToOrder = Me.Group1_DoorPanel.Questions("Custom Slab Made To Order")
                Me.Q5_DoorPanel_SteelSlabStyle = Me.Group1_DoorPanel.Questions("Steel Slab Style")
                Me.Q7_DoorPanel_PrestigeMouldingStyle = Me.Group1_DoorPanel.Questions("Prestige Moulding Style")
            End If
            ' Each of the three parent lookups runs only for its own question left Nothing by the
            ' local group.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q3NullGroup As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", q3NullGroup, Me.Q2_DoorPanel_CustomSlabMadeToOrder)
                End If
                If Me.Q5_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", q3NullGroup, Me.Q5_DoorPanel_SteelSlabStyle)
                End If
                If Me.Q7_DoorPanel_PrestigeMouldingStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", q3NullGroup, Me.Q7_DoorPanel_PrestigeMouldingStyle)
                End If
            End If
            If Me.Q2_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
                Me.QV2_DoorPanel_CustomSlabMadeToOrderAnswer = Me.Q2_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            End If
            If Me.Q5_DoorPanel_SteelSlabStyle IsNot Nothing Then
                Me.QV5_DoorPanel_SteelSlabStyleAnswer = Me.Q5_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            If Me.Q7_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                Me.QV7_DoorPanel_PrestigeMouldingStyleAnswer = Me.Q7_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the three "Sidelite Panel" questions in the same way as the door panel
        ''' questions.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If Me.Group3_SidelitePanel IsNot Nothing Then
                Me.Q4_SidelitePanel_SideliteCustomSlabMadeToOrder = Me.Group3_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
                Me.Q6_SidelitePanel_SteelSideliteStyle = Me.Group3_SidelitePanel.Questions("Steel Sidelite Style")
                Me.Q8_SidelitePanel_SidelitePrestigeMouldingStyle = Me.Group3_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
            End If
            ' The group names passed to the parent lookup match the local group name, so the same
            ' question is searched for under the same group on both windows.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim q4NullGroup As QuestionGroup = Nothing
                If Me.Q4_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", q4NullGroup, Me.Q4_SidelitePanel_SideliteCustomSlabMadeToOrder)
                End If
                If Me.Q6_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", q4NullGroup, Me.Q6_SidelitePanel_SteelSideliteStyle)
                End If
                If Me.Q8_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", q4NullGroup, Me.Q8_SidelitePanel_SidelitePrestigeMouldingStyle)
                End If
            End If
            If Me.Q4_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
                Me.QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Me.Q4_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
            End If
            If Me.Q6_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                Me.QV6_SidelitePanel_SteelSideliteStyleAnswer = Me.Q6_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            If Me.Q8_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                Me.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Me.Q8_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then fills the door panel questions before the sidelite panel ones.
        ''' The two sets do not depend on each other.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Minimal snapshot that records only the window and its series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC85
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' Stays 0 when no window was supplied.
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Sets oWindow before InitOtherFields, which returns at once when it is Nothing.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNPC94
        ''' <summary>
        ''' Window whose product type, frame options colour, frame material, jamb width, custom jamb
        ''' width and operation/venting answers are cached by the methods below.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's ProductType by InitOtherFields.
        ''' </summary>
        Public iPType As ProductTypes
        ''' <summary>
        ''' Cached Boolean flags without not-set companions. They default to False and are not
        ''' assigned here.
        ''' </summary>
        Public CF_A15I709Cs As Boolean
        Public CF_A16I709Cs As Boolean
        Public CF_A80I709Cs As Boolean
        Public CF_A125I709Cs As Boolean
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_TransomFrameMaterial As Question
        Public QV4_Frame_TransomFrameMaterialAnswer As String
        Public Q7_Frame_JambWidth As Question
        Public QV7_Frame_JambWidthAnswer As String
        ''' <summary>
        ''' The free-numeric question has no QV string field, because its answer is read as a float
        ''' in InitQuestions2.
        ''' </summary>
        Public Q8_Frame_CustomJambOverallWidthFreeNumeric As Question
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_OperationVenting As Question
        Public QV6_UnitType_OperationVentingAnswer As String
        ''' <summary>
        ''' Caches the product type. With no window, the field keeps its type's default value.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            Me.iPType = Me.oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves "Frame Options Color" in "Color / Finish", with the parent fallback, and caches
        ''' its backend name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_FrameOptionsColor = Me.Group1_ColorFinish.Questions("Frame Options Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", q2NullGroup, Me.Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Me.Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                Me.QV2_ColorFinish_FrameOptionsColorAnswer = Me.Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves three "Frame" questions with the parent fallback.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group3_Frame = oWindow.QuestionGroups("Frame")
            If Me.Group3_Frame IsNot Nothing Then
                Me.Q4_Frame_TransomFrameMaterial = Me.Group3_Frame.Questions("Transom Frame Material")
                Me.Q7_Frame_JambWidth = Me.Group3_Frame.Questions("Jamb Width")
                ' The field carries a FreeNumeric suffix, but the key is just "Custom Jamb Overall
                ' Width". The parent lookup below uses the same key.
                Me.Q8_Frame_CustomJambOverallWidthFreeNumeric = Me.Group3_Frame.Questions("Custom Jamb Overall Width")
            End If
            ' One local receives the parent's group for all three lookups and is discarded.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q4_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", q2NullGroup, Me.Q4_Frame_TransomFrameMaterial)
                End If
                If Me.Q7_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", q2NullGroup, Me.Q7_Frame_JambWidth)
                End If
                If Me.Q8_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", q2NullGroup, Me.Q8_Frame_CustomJambOverallWidthFreeNumeric)
                End If
            End If
            ' The first two answers are cached as backend names.
            If Me.Q4_Frame_TransomFrameMaterial IsNot Nothing Then
                Me.QV4_Frame_TransomFrameMaterialAnswer = Me.Q4_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Me.Q7_Frame_JambWidth IsNot Nothing Then
                Me.QV7_Frame_JambWidthAnswer = Me.Q7_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Me.Q8_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                ' This question is read through CurrentFloatValue instead of a backend name. Its
                ' cached value is a number, and it is assigned only when the question resolved.
                Me.QV8_Frame_CustomJambOverallWidthFloatValue = Me.Q8_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Operation / Venting" in "Unit Type", with the parent fallback, and caches its
        ''' backend name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group5_UnitType = oWindow.QuestionGroups("Unit Type")
            If Me.Group5_UnitType IsNot Nothing Then
                Me.Q6_UnitType_OperationVenting = Me.Group5_UnitType.Questions("Operation / Venting")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q6_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", q2NullGroup, Me.Q6_UnitType_OperationVenting)
                End If
            End If
            If Me.Q6_UnitType_OperationVenting IsNot Nothing Then
                Me.QV6_UnitType_OperationVentingAnswer = Me.Q6_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
        End Sub

    End Class

    Partial Private Class WindowInfo_WNPC109
        ''' <summary>
        ''' Resolves "Frame Options Color" in "Color / Finish". A question found on the window
        ''' itself takes priority over the parent's.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' When the group is missing, Group3_ColorFinish stays Nothing, and the question
            ' depends entirely on the parent lookup.
            Me.Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Me.Group3_ColorFinish IsNot Nothing Then
                Me.Q4_ColorFinish_FrameOptionsColor = Me.Group3_ColorFinish.Questions("Frame Options Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q4_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", q2NullGroup, Me.Q4_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Me.Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then
                Me.QV4_ColorFinish_FrameOptionsColorAnswer = Me.Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Base Color" inside the group of the same name. Both lookup arguments are
        ''' therefore the same text.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Me.Group5_BaseColor IsNot Nothing Then
                Me.Q6_BaseColor_BaseColor = Me.Group5_BaseColor.Questions("Base Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q6_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", q2NullGroup, Me.Q6_BaseColor_BaseColor)
                End If
            End If
            If Me.Q6_BaseColor_BaseColor IsNot Nothing Then
                Me.QV6_BaseColor_BaseColorAnswer = Me.Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then runs the other-field initializer followed by the three question
        ''' initializers. Each returns early on a Nothing window.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of the base product type as text, plus the brickmould/nail fin, frame options
    ''' colour and base colour answers.
    ''' </summary>
    Private Class WindowInfo_WNPC110
        Public oWindow As AWindow
        ''' <summary>
        ''' Text form of the window's BaseProductType. It stays Nothing when no window was supplied.
        ''' </summary>
        Public sBasePType As String
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String
        ''' <summary>
        ''' Converts BaseProductType with ToString so that later code can compare it as a string.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            Me.sBasePType = Me.oWindow.BaseProductType.ToString()
        End Sub

        ''' <summary>
        ''' Resolves "Brickmould or Nail Fin" in "Frame" locally, otherwise from the parent window,
        ''' and caches the answer's backend name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_BrickmouldorNailFin = Me.Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", q2NullGroup, Me.Q2_Frame_BrickmouldorNailFin)
                End If
            End If
            If Me.Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                Me.QV2_Frame_BrickmouldorNailFinAnswer = Me.Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same "Color / Finish" / "Frame Options Color" lookup and caching as in the other
        ''' snapshots that read this question.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Me.Group3_ColorFinish IsNot Nothing Then
                Me.Q4_ColorFinish_FrameOptionsColor = Me.Group3_ColorFinish.Questions("Frame Options Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q4_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", q2NullGroup, Me.Q4_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Me.Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then
                Me.QV4_ColorFinish_FrameOptionsColorAnswer = Me.Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Base Color" in "Base Color". If neither this window nor its parent has it, QV6
        ''' stays Nothing.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Me.Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Me.Group5_BaseColor IsNot Nothing Then
                Me.Q6_BaseColor_BaseColor = Me.Group5_BaseColor.Questions("Base Color")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim q2NullGroup As QuestionGroup = Nothing
                If Me.Q6_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", q2NullGroup, Me.Q6_BaseColor_BaseColor)
                End If
            End If
            If Me.Q6_BaseColor_BaseColor IsNot Nothing Then
                Me.QV6_BaseColor_BaseColorAnswer = Me.Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Assigns oWindow before the four initializers, since each one checks it and exits early
        ''' when it is Nothing.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub

    End Class

End Class
