' Each nested class takes a snapshot of one window for bill-of-materials logic, so later code can
' test plain fields instead of querying the window again. A snapshot holds the product type,
' looked-up question objects with their current backend answer names, and in some cases a numeric
' value. Each constructor stores the window and then runs its Init methods in a fixed sequence;
' every Init method returns at once when the window is Nothing, so all fields keep their declared
' defaults. Question lookups try the window's own named group first and fall back to the parent
' window only for questions still missing. Answers are copied only after both steps. A question
' found nowhere leaves its answer string Nothing, and numeric fields keep -1.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Class Members..."
    ''' <summary>
    ''' Snapshot of a window's door-panel and sidelite glass answers plus its unit type, filled
    ''' entirely by the constructor; the QV strings hold the answers as read at construction and
    ''' this class never refreshes them.
    ''' </summary>
    Private Class WindowInfo_WNPC216
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields exits before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Each CFNotSet_ flag starts True beside a CF_ value that starts False. The constructor
        ''' path assigns neither, so each pair keeps these defaults until something else sets them.
        ''' </summary>
        Public CFNotSet_IsGlassMouldingShaped As Boolean = True
        Public CF_IsGlassMouldingShaped As Boolean
        Public CFNotSet_IsGlassMouldingInTrackpoint As Boolean = True
        Public CF_IsGlassMouldingInTrackpoint As Boolean
        Public CFNotSet_InstTableLookup528574575909 As Boolean = True
        Public CF_InstTableLookup528574575909 As Boolean
        'Group1_DoorPanel questions
        Public Group1_DoorPanel As QuestionGroup
        ''' <summary>
        ''' Question fields and answer fields come in pairs. The Q field holds the question found,
        ''' and the QV field holds that question's CurrentAnswerBackendName, which stays Nothing
        ''' when the question is found neither on the window nor on its parent.
        ''' </summary>
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String
        Public Q5_DoorPanel_GlassSize As Question
        Public QV5_DoorPanel_GlassSizeAnswer As String
        Public Q8_DoorPanel_DoorGlassFamily As Question
        Public QV8_DoorPanel_DoorGlassFamilyAnswer As String
        'Group3_SidelitePanel questions
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q9_SidelitePanel_SideliteGlassFamily As Question
        Public QV9_SidelitePanel_SideliteGlassFamilyAnswer As String
        'Group6_UnitType questions
        Public Group6_UnitType As QuestionGroup
        Public Q7_UnitType_UnitType As Question
        Public QV7_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' This guard appears in every Init method; with no window, the method returns before
            ' touching any field.
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The group indexer result is checked for Nothing below, so a window without a Door
            ' Panel group leaves all three questions Nothing and goes straight to the parent
            ' fallback.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                ' Each question name is looked up separately, so a group that has some of these
                ' questions but not others fills only the matching fields.
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
                Q5_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
                Q8_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            ' The parent fallback runs only for questions the local group did not supply. For
            ' example, if the window's Door Panel group has Glass Size but not Glass Moulding,
            ' only Glass Moulding and Door Glass Family are searched on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' oQG is a scratch argument shared by the FindQuestion calls below and is never
                ' read after them; only the question field passed last is kept.
                Dim oQG As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", oQG, Q2_DoorPanel_GlassMoulding)
                If Q5_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQG, Q5_DoorPanel_GlassSize)
                If Q8_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQG, Q8_DoorPanel_DoorGlassFamily)
            End If

            ' Answers are read after the fallback so that a question found on the parent also gets
            ' its answer copied; reading them earlier would miss those.
            If Q2_DoorPanel_GlassMoulding IsNot Nothing Then
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If
            If Q5_DoorPanel_GlassSize IsNot Nothing Then
                QV5_DoorPanel_GlassSizeAnswer = Q5_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            If Q8_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV8_DoorPanel_DoorGlassFamilyAnswer = Q8_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' Same local-then-parent lookup as InitQuestions1, applied to the two sidelite
            ' questions of the Sidelite Panel group.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
                Q9_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", oQG, Q4_SidelitePanel_SideliteGlassMoulding)
                If Q9_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", oQG, Q9_SidelitePanel_SideliteGlassFamily)
            End If

            ' A sidelite question missing from both the window and its parent leaves its answer
            ' string Nothing, not empty.
            If Q4_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            End If
            If Q9_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV9_SidelitePanel_SideliteGlassFamilyAnswer = Q9_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            ' Unit Type is both the group name and the question name, so the parent lookup passes
            ' the same text twice.
            Group6_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group6_UnitType IsNot Nothing Then
                Q7_UnitType_UnitType = Group6_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q7_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQG, Q7_UnitType_UnitType)
            End If

            If Q7_UnitType_UnitType IsNot Nothing Then
                QV7_UnitType_UnitTypeAnswer = Q7_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before the Init calls, because each of them reads oWindow
            ' and exits when it is Nothing.
            Me.oWindow = oWindow
            ' The Init methods write disjoint sets of fields, so their relative order does not
            ' change the result.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of a window's series and product types, its base color, color/finish,
    ''' operating-panel and screen answers, and the Call Height dimension value.
    ''' </summary>
    Private Class WindowInfo_WNPC193
        Public oWindow As AWindow
        ''' <summary>
        ''' Like the type fields below, this stays at its default of 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Holds the base product type as an enumeration value, while sBasePType holds the same
        ''' value as text.
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        Public sBasePType As String
        Public CFNotSet_isInstMid24111S As Boolean = True
        Public CF_isInstMid24111S As Boolean
        Public CFNotSet_isInstMid24111R As Boolean = True
        Public CF_isInstMid24111R As Boolean
        'Group1_BaseColor questions
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q5_BaseColor_BaseColor As Question
        Public QV5_BaseColor_BaseColorAnswer As String
        Public Q18_BaseColor_InteriorAluminumBaseColor As Question
        Public QV18_BaseColor_InteriorAluminumBaseColorAnswer As String
        'Group3_ColorFinish questions
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_FrameOptionsColor As Question
        Public QV6_ColorFinish_FrameOptionsColorAnswer As String
        Public Q7_ColorFinish_PaintColor As Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Q8_ColorFinish_ExteriorColor As Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q9_ColorFinish_ExteriorPaintColor As Question
        Public QV9_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q10_ColorFinish_ScreenColor As Question
        Public QV10_ColorFinish_ScreenColorAnswer As String
        Public Q19_ColorFinish_InteriorColor As Question
        Public QV19_ColorFinish_InteriorColorAnswer As String
        'Group11_UnitType questions
        Public Group11_UnitType As QuestionGroup
        Public Q12_UnitType_OperatingPanelExteriorView As Question
        Public QV12_UnitType_OperatingPanelExteriorViewAnswer As String
        'Group13_Screen questions
        Public Group13_Screen As QuestionGroup
        Public Q14_Screen_ScreenOption As Question
        Public QV14_Screen_ScreenOptionAnswer As String
        Public Q15_Screen_ScreenSide As Question
        Public QV15_Screen_ScreenSideAnswer As String
        Public Q17_Screen_SliderScreenColor As Question
        Public QV17_Screen_SliderScreenColorAnswer As String
        'Group11_UnitType dimensions
        Public D16_CallHeightFree As Dimension
        ''' <summary>
        ''' A value of -1 means no Call Height dimension was found, because InitDimensions
        ''' overwrites this field only when FindDimension yields a dimension.
        ''' </summary>
        Public DV16_CallHeightValue As Single = -1
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            ' Casting to System.Enum makes ToString return the enumeration member's name rather
            ' than its number. A value with no named member comes out as its digits.
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The Base Color group also holds a question named Base Color, so the same text
            ' appears as both group and question key in the fallback below.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q18_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' Each of the three base-color questions falls back to the parent independently, so
            ' one snapshot can mix local and parent questions.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oQG, Q2_BaseColor_ExteriorAluminumBaseColor)
                If Q5_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oQG, Q5_BaseColor_BaseColor)
                If Q18_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oQG, Q18_BaseColor_InteriorAluminumBaseColor)
            End If

            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q5_BaseColor_BaseColor IsNot Nothing Then
                QV5_BaseColor_BaseColorAnswer = Q5_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q18_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV18_BaseColor_InteriorAluminumBaseColorAnswer = Q18_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' The group key includes spaces and a slash. The local lookup and the parent fallback
            ' use identical text, so both search the same group.
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
                Q6_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
                Q7_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q8_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
                Q9_ColorFinish_ExteriorPaintColor = Group3_ColorFinish.Questions("Exterior Paint Color")
                Q10_ColorFinish_ScreenColor = Group3_ColorFinish.Questions("Screen Color")
                Q19_ColorFinish_InteriorColor = Group3_ColorFinish.Questions("Interior Color")
            End If
            ' Any of the seven color/finish questions the window lacks is searched on the parent
            ' separately; for example, a window holding only Paint locally fetches the other six
            ' from the parent when it has them.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQG, Q4_ColorFinish_Paint)
                If Q6_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQG, Q6_ColorFinish_FrameOptionsColor)
                If Q7_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oQG, Q7_ColorFinish_PaintColor)
                If Q8_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oQG, Q8_ColorFinish_ExteriorColor)
                If Q9_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", oQG, Q9_ColorFinish_ExteriorPaintColor)
                If Q10_ColorFinish_ScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", oQG, Q10_ColorFinish_ScreenColor)
                If Q19_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", oQG, Q19_ColorFinish_InteriorColor)
            End If

            ' The answers are copied one by one after the fallback, each guarded by its own
            ' Nothing check.
            If Q4_ColorFinish_Paint IsNot Nothing Then
                QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV6_ColorFinish_FrameOptionsColorAnswer = Q6_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Q7_ColorFinish_PaintColor IsNot Nothing Then
                QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Q8_ColorFinish_ExteriorColor IsNot Nothing Then
                QV8_ColorFinish_ExteriorColorAnswer = Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q9_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                QV9_ColorFinish_ExteriorPaintColorAnswer = Q9_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Q10_ColorFinish_ScreenColor IsNot Nothing Then
                QV10_ColorFinish_ScreenColorAnswer = Q10_ColorFinish_ScreenColor.CurrentAnswerBackendName
            End If
            If Q19_ColorFinish_InteriorColor IsNot Nothing Then
                QV19_ColorFinish_InteriorColorAnswer = Q19_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            ' The group name Unit Type is shared with WindowInfo_WNPC216, but this class reads a
            ' different question from it.
            Group11_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group11_UnitType IsNot Nothing Then
                Q12_UnitType_OperatingPanelExteriorView = Group11_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q12_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q12_UnitType_OperatingPanelExteriorView)
            End If

            If Q12_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV12_UnitType_OperatingPanelExteriorViewAnswer = Q12_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub

            Group13_Screen = oWindow.QuestionGroups("Screen")
            If Group13_Screen IsNot Nothing Then
                Q14_Screen_ScreenOption = Group13_Screen.Questions("Screen Option")
                Q15_Screen_ScreenSide = Group13_Screen.Questions("Screen Side")
                ' This key ends with a space, and the parent lookup below uses the same text, so
                ' both searches look for that exact name.
                Q17_Screen_SliderScreenColor = Group13_Screen.Questions("Slider Screen Color ")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q14_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oQG, Q14_Screen_ScreenOption)
                If Q15_Screen_ScreenSide Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", oQG, Q15_Screen_ScreenSide)
                If Q17_Screen_SliderScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", oQG, Q17_Screen_SliderScreenColor)
            End If

            ' Screen answers are copied only after the parent fallback, matching the other Init
            ' methods.
            If Q14_Screen_ScreenOption IsNot Nothing Then
                QV14_Screen_ScreenOptionAnswer = Q14_Screen_ScreenOption.CurrentAnswerBackendName
            End If
            If Q15_Screen_ScreenSide IsNot Nothing Then
                QV15_Screen_ScreenSideAnswer = Q15_Screen_ScreenSide.CurrentAnswerBackendName
            End If
            If Q17_Screen_SliderScreenColor IsNot Nothing Then
                QV17_Screen_SliderScreenColorAnswer = Q17_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            ' The dimension is looked up on the window itself only; unlike the questions, it has
            ' no parent fallback.
            oWindow.FindDimension("Call Height", D16_CallHeightFree)
            If D16_CallHeightFree IsNot Nothing Then
                ' Value replaces the -1 default only when the dimension was found.
                DV16_CallHeightValue = D16_CallHeightFree.Value
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Same sequence as the other snapshot classes, with InitDimensions added last; each
            ' step fills its own fields, so no step depends on another.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
            Me.InitQuestions4()
            Me.InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of a window's frame-options color, operation/venting and frame answers. One frame
    ''' question is numeric and is kept as a Single instead of a backend name.
    ''' </summary>
    Private Class WindowInfo_WNPC198
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Like the flags in the other classes, this starts True beside a CF_ value starting False,
        ''' and the constructor path assigns neither.
        ''' </summary>
        Public CFNotSet_AcI717Cs As Boolean = True
        Public CF_AcI717Cs As Boolean
        'Group1_ColorFinish questions
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        'Group3_UnitType questions
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperationVenting As Question
        Public QV4_UnitType_OperationVentingAnswer As String
        'Group5_Frame questions
        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_TransomFrameMaterial As Question
        Public QV6_Frame_TransomFrameMaterialAnswer As String
        Public Q7_Frame_JambWidth As Question
        Public QV7_Frame_JambWidthAnswer As String
        Public Q8_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Keeps -1 unless the Custom Jamb Overall Width question is found on the window or its
        ''' parent, in which case that question's CurrentFloatValue replaces it.
        ''' </summary>
        Public QV8_Frame_CustomJambOverallWidthFloatValue As Single = -1
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Frame Options Color is read from the same Color / Finish group key used by
            ' WindowInfo_WNPC193, with the same parent fallback.
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oQG, Q2_ColorFinish_FrameOptionsColor)
            End If

            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_OperationVenting = Group3_UnitType.Questions("Operation / Venting")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oQG, Q4_UnitType_OperationVenting)
            End If

            If Q4_UnitType_OperationVenting IsNot Nothing Then
                QV4_UnitType_OperationVentingAnswer = Q4_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            ' The Frame group supplies two text answers and one numeric answer; all three use the
            ' same local-then-parent lookup.
            Group5_Frame = oWindow.QuestionGroups("Frame")
            If Group5_Frame IsNot Nothing Then
                Q6_Frame_TransomFrameMaterial = Group5_Frame.Questions("Transom Frame Material")
                Q7_Frame_JambWidth = Group5_Frame.Questions("Jamb Width")
                Q8_Frame_CustomJambOverallWidthFreeNumeric = Group5_Frame.Questions("Custom Jamb Overall Width")
            End If
            ' Only questions still Nothing after the local lookup are searched on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q6_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oQG, Q6_Frame_TransomFrameMaterial)
                If Q7_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQG, Q7_Frame_JambWidth)
                If Q8_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oQG, Q8_Frame_CustomJambOverallWidthFreeNumeric)
            End If

            If Q6_Frame_TransomFrameMaterial IsNot Nothing Then
                QV6_Frame_TransomFrameMaterialAnswer = Q6_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Q7_Frame_JambWidth IsNot Nothing Then
                QV7_Frame_JambWidthAnswer = Q7_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q8_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                ' This question is read with CurrentFloatValue rather than
                ' CurrentAnswerBackendName, which is why its result goes to a Single field.
                QV8_Frame_CustomJambOverallWidthFloatValue = Q8_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window first, then fills the product type and the three question groups
            ' in sequence.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNPC155
        ''' <summary>
        ''' This part of the class holds the window, one CF_ value, and the door and sidelite glass
        ''' questions.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Unlike the CF_ values of the other snapshot classes, this one has no CFNotSet_ companion
        ''' here, so its False default cannot be told apart from an assigned False.
        ''' </summary>
        Public CF_IsDecLiteInTrackPoint As Boolean
        'Group1_DoorPanel questions
        Public Group1_DoorPanel As QuestionGroup
        ''' <summary>
        ''' Each question is paired with its answer string, which stays Nothing when the question is
        ''' found neither locally nor on the parent.
        ''' </summary>
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q5_DoorPanel_ODLGlassName As Question
        Public QV5_DoorPanel_ODLGlassNameAnswer As String
        Public Q6_DoorPanel_GlassSize As Question
        Public QV6_DoorPanel_GlassSizeAnswer As String
        Public Q7_DoorPanel_EnergeticGlass As Question
        Public QV7_DoorPanel_EnergeticGlassAnswer As String
        'Group3_SidelitePanel questions
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q8_SidelitePanel_SideliteODLGlassName As Question
        Public QV8_SidelitePanel_SideliteODLGlassNameAnswer As String
        Public Q9_SidelitePanel_SideliteGlassSize As Question
        Public QV9_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q10_SidelitePanel_SideliteEnergeticGlass As Question
        Public QV10_SidelitePanel_SideliteEnergeticGlassAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' Same Nothing guard as the Init methods of the other classes.
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Uses the same local-then-parent lookup for four door-panel glass questions; the Door
            ' Glass Family and Glass Size keys match those used by WindowInfo_WNPC216.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q5_DoorPanel_ODLGlassName = Group1_DoorPanel.Questions("ODL Glass Name")
                Q6_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
                Q7_DoorPanel_EnergeticGlass = Group1_DoorPanel.Questions("Energetic Glass")
            End If
            ' Only the door-panel questions the local group did not supply are searched on the
            ' parent window.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQG, Q2_DoorPanel_DoorGlassFamily)
                If Q5_DoorPanel_ODLGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "ODL Glass Name", oQG, Q5_DoorPanel_ODLGlassName)
                If Q6_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oQG, Q6_DoorPanel_GlassSize)
                If Q7_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", oQG, Q7_DoorPanel_EnergeticGlass)
            End If

            ' Answers are read after the fallback so that parent-supplied questions are included,
            ' each guarded against Nothing.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q5_DoorPanel_ODLGlassName IsNot Nothing Then
                QV5_DoorPanel_ODLGlassNameAnswer = Q5_DoorPanel_ODLGlassName.CurrentAnswerBackendName
            End If
            If Q6_DoorPanel_GlassSize IsNot Nothing Then
                QV6_DoorPanel_GlassSizeAnswer = Q6_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            If Q7_DoorPanel_EnergeticGlass IsNot Nothing Then
                QV7_DoorPanel_EnergeticGlassAnswer = Q7_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If
        End Sub
    End Class
#End Region
End Class
