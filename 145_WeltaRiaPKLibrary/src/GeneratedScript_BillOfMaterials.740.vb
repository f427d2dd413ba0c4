' Wraps an AWindow in small per-window snapshot classes that hold its configuration questions and
' their current answers as plain fields for the bill-of-materials logic. A snapshot's constructor
' stores the window, then runs its init methods in a fixed order. InitOtherFields copies scalar
' window properties, and each InitQuestionsN handles one question group. A group step reads the
' named group from the window and takes named questions from it. It then asks the parent window's
' FindQuestion for any question that is still Nothing, and finally copies each found question's
' CurrentAnswerBackendName into a matching QV string field. A window, group or question that is
' absent leaves its fields at their defaults, so readers must expect Nothing.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Window Info Classes"
  ''' <summary>
  ''' Snapshot of one window covering the Hardware, Unit Type, Base Color, Color / Finish, Frame and
  ''' Screen groups plus the series id. The constructor fills the fields once and nothing here
  ''' refreshes them. The QV strings therefore keep the answers as they were at construction, while
  ''' the Q fields still point at the Question objects themselves.
  ''' </summary>
  Private Class WindowInfo_WNPC501

    ''' <summary>
    ''' Window the snapshot reads from; every init method exits at once when it is Nothing, leaving
    ''' the fields it would set at their defaults (Nothing for references and strings, 0 for
    ''' integers).
    ''' </summary>
    Public oWindow As AWindow

    ''' <summary>
    ''' Copies scalar window properties; it runs first in the constructor, but no question step
    ''' reads what it sets.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitOtherFields()
      If (oWindow Is Nothing) Then Exit Sub
      ' With no window this line is skipped and iSeriesID stays at the Integer default of 0.
      iSeriesID = oWindow.SeriesID
    End Sub
    Public iSeriesID As Integer

    ''' <summary>
    ''' Resolves the five Hardware questions. Traced case: the window has no Hardware group, so
    ''' Group1_Hardware is Nothing and all five questions stay Nothing. With a parent present, each
    ''' question is then looked up through the parent's FindQuestion, and any question found there
    ''' gets its answer copied below. Group1_Hardware still remains Nothing, because the parent
    ''' lookup never writes the group field.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions1()
      If (oWindow Is Nothing) Then Exit Sub

      ' The result is tested for Nothing before use, so a window without this group falls through
      ' to the parent lookup.
      Group1_Hardware = oWindow.QuestionGroups("Hardware")
      ' Questions are read only when the group was found, so a missing group does not lead to a
      ' call on Nothing.
      If (Group1_Hardware IsNot Nothing) Then
        Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
        Q14_Hardware_CutPanelHandle = Group1_Hardware.Questions("Cut Panel Handle")
        Q20_Hardware_LumaExteriorHandleColor = Group1_Hardware.Questions("Luma Exterior Handle Color")
        Q22_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
        Q24_Hardware_LumaInteriorHandleColor = Group1_Hardware.Questions("Luma Interior Handle Color")
      End If

      ' The fallback to the parent window runs only for questions the window itself did not
      ' supply; a question already found locally is never replaced by the parent's.
      If (oWindow.ParentWindow IsNot Nothing) Then
        ' Scratch group argument for FindQuestion, shared by every lookup in this block and
        ' dropped at its end; it is never copied into Group1_Hardware.
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        ' The question field itself is passed as the last argument to receive the result; if the
        ' lookup leaves it Nothing, the answer step below simply skips it.
        If (Q2_Hardware_LockType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Stupid_RebuildFindQWillResetQG, Q2_Hardware_LockType)
        If (Q14_Hardware_CutPanelHandle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Cut Panel Handle", Stupid_RebuildFindQWillResetQG, Q14_Hardware_CutPanelHandle)
        If (Q20_Hardware_LumaExteriorHandleColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", Stupid_RebuildFindQWillResetQG, Q20_Hardware_LumaExteriorHandleColor)
        If (Q22_Hardware_LockColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", Stupid_RebuildFindQWillResetQG, Q22_Hardware_LockColor)
        If (Q24_Hardware_LumaInteriorHandleColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", Stupid_RebuildFindQWillResetQG, Q24_Hardware_LumaInteriorHandleColor)
      End If

      ' Answers are read only after both the local and parent lookups, so a question found either
      ' way yields its backend name. An unresolved question leaves its QV field Nothing rather
      ' than an empty string.
      If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
      If (Q14_Hardware_CutPanelHandle IsNot Nothing) Then QV14_Hardware_CutPanelHandleAnswer = Q14_Hardware_CutPanelHandle.CurrentAnswerBackendName
      If (Q20_Hardware_LumaExteriorHandleColor IsNot Nothing) Then QV20_Hardware_LumaExteriorHandleColorAnswer = Q20_Hardware_LumaExteriorHandleColor.CurrentAnswerBackendName
      If (Q22_Hardware_LockColor IsNot Nothing) Then QV22_Hardware_LockColorAnswer = Q22_Hardware_LockColor.CurrentAnswerBackendName
      If (Q24_Hardware_LumaInteriorHandleColor IsNot Nothing) Then QV24_Hardware_LumaInteriorHandleColorAnswer = Q24_Hardware_LumaInteriorHandleColor.CurrentAnswerBackendName
    End Sub
    ''' <summary>
    ''' Group and question references are kept alongside their cached answers, so code holding the
    ''' snapshot can reach the Question objects as well as the answer strings.
    ''' </summary>
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_LockType As Question
    Public QV2_Hardware_LockTypeAnswer As String
    Public Q14_Hardware_CutPanelHandle As Question
    Public QV14_Hardware_CutPanelHandleAnswer As String
    Public Q20_Hardware_LumaExteriorHandleColor As Question
    Public QV20_Hardware_LumaExteriorHandleColorAnswer As String
    Public Q22_Hardware_LockColor As Question
    Public QV22_Hardware_LockColorAnswer As String
    Public Q24_Hardware_LumaInteriorHandleColor As Question
    Public QV24_Hardware_LumaInteriorHandleColorAnswer As String

    ''' <summary>
    ''' Same lookup pattern for the single Product Branding question in the Unit Type group; it
    ''' depends on no field set by the other init steps.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions2()
      If (oWindow Is Nothing) Then Exit Sub

      ' If the window lacks a Unit Type group this stays Nothing, and Product Branding can only
      ' come from the parent.
      Group3_UnitType = oWindow.QuestionGroups("Unit Type")
      If (Group3_UnitType IsNot Nothing) Then
        Q4_UnitType_ProductBranding = Group3_UnitType.Questions("Product Branding")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q4_UnitType_ProductBranding Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", Stupid_RebuildFindQWillResetQG, Q4_UnitType_ProductBranding)
      End If

      ' QV4 stays Nothing when neither the window nor its parent supplied Product Branding.
      If (Q4_UnitType_ProductBranding IsNot Nothing) Then QV4_UnitType_ProductBrandingAnswer = Q4_UnitType_ProductBranding.CurrentAnswerBackendName
    End Sub
    Public Group3_UnitType As QuestionGroup
    Public Q4_UnitType_ProductBranding As Question
    Public QV4_UnitType_ProductBrandingAnswer As String

    ''' <summary>
    ''' In the Base Color group, the group and one of its questions share the name Base Color. That
    ''' same text goes to both QuestionGroups and Questions and to both FindQuestion name arguments.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions3()
      If (oWindow Is Nothing) Then Exit Sub

      Group5_BaseColor = oWindow.QuestionGroups("Base Color")
      If (Group5_BaseColor IsNot Nothing) Then
        Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
        Q19_BaseColor_ExteriorAluminumBaseColor = Group5_BaseColor.Questions("Exterior Aluminum Base Color")
        Q23_BaseColor_InteriorAluminumBaseColor = Group5_BaseColor.Questions("Interior Aluminum Base Color")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q6_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Stupid_RebuildFindQWillResetQG, Q6_BaseColor_BaseColor)
        If (Q19_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", Stupid_RebuildFindQWillResetQG, Q19_BaseColor_ExteriorAluminumBaseColor)
        If (Q23_BaseColor_InteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Stupid_RebuildFindQWillResetQG, Q23_BaseColor_InteriorAluminumBaseColor)
      End If

      If (Q6_BaseColor_BaseColor IsNot Nothing) Then QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
      If (Q19_BaseColor_ExteriorAluminumBaseColor IsNot Nothing) Then QV19_BaseColor_ExteriorAluminumBaseColorAnswer = Q19_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
      If (Q23_BaseColor_InteriorAluminumBaseColor IsNot Nothing) Then QV23_BaseColor_InteriorAluminumBaseColorAnswer = Q23_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
    End Sub
    Public Group5_BaseColor As QuestionGroup
    Public Q6_BaseColor_BaseColor As Question
    Public QV6_BaseColor_BaseColorAnswer As String
    Public Q19_BaseColor_ExteriorAluminumBaseColor As Question
    Public QV19_BaseColor_ExteriorAluminumBaseColorAnswer As String
    Public Q23_BaseColor_InteriorAluminumBaseColor As Question
    Public QV23_BaseColor_InteriorAluminumBaseColorAnswer As String

    ''' <summary>
    ''' Color / Finish group with six questions. The group name, with its spaces and slash, is
    ''' written separately in the QuestionGroups call and in every FindQuestion call, so each copy
    ''' must be kept identical for the local and parent lookups to agree.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions4()
      If (oWindow Is Nothing) Then Exit Sub

      Group7_ColorFinish = oWindow.QuestionGroups("Color / Finish")
      If (Group7_ColorFinish IsNot Nothing) Then
        Q8_ColorFinish_Paint = Group7_ColorFinish.Questions("Paint")
        Q9_ColorFinish_PaintMortiseHandle = Group7_ColorFinish.Questions("Paint Mortise Handle")
        Q10_ColorFinish_InteriorColor = Group7_ColorFinish.Questions("Interior Color")
        Q11_ColorFinish_PaintColor = Group7_ColorFinish.Questions("Paint Color")
        Q21_ColorFinish_ExteriorColor = Group7_ColorFinish.Questions("Exterior Color")
        Q25_ColorFinish_InteriorHandleColor = Group7_ColorFinish.Questions("Interior Handle Color")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q8_ColorFinish_Paint Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", Stupid_RebuildFindQWillResetQG, Q8_ColorFinish_Paint)
        If (Q9_ColorFinish_PaintMortiseHandle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", Stupid_RebuildFindQWillResetQG, Q9_ColorFinish_PaintMortiseHandle)
        If (Q10_ColorFinish_InteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", Stupid_RebuildFindQWillResetQG, Q10_ColorFinish_InteriorColor)
        If (Q11_ColorFinish_PaintColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", Stupid_RebuildFindQWillResetQG, Q11_ColorFinish_PaintColor)
        If (Q21_ColorFinish_ExteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", Stupid_RebuildFindQWillResetQG, Q21_ColorFinish_ExteriorColor)
        If (Q25_ColorFinish_InteriorHandleColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Handle Color", Stupid_RebuildFindQWillResetQG, Q25_ColorFinish_InteriorHandleColor)
      End If

      ' Each answer line is independent, so one unresolved question does not stop the others from
      ' being cached.
      If (Q8_ColorFinish_Paint IsNot Nothing) Then QV8_ColorFinish_PaintAnswer = Q8_ColorFinish_Paint.CurrentAnswerBackendName
      If (Q9_ColorFinish_PaintMortiseHandle IsNot Nothing) Then QV9_ColorFinish_PaintMortiseHandleAnswer = Q9_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName
      If (Q10_ColorFinish_InteriorColor IsNot Nothing) Then QV10_ColorFinish_InteriorColorAnswer = Q10_ColorFinish_InteriorColor.CurrentAnswerBackendName
      If (Q11_ColorFinish_PaintColor IsNot Nothing) Then QV11_ColorFinish_PaintColorAnswer = Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
      If (Q21_ColorFinish_ExteriorColor IsNot Nothing) Then QV21_ColorFinish_ExteriorColorAnswer = Q21_ColorFinish_ExteriorColor.CurrentAnswerBackendName
      If (Q25_ColorFinish_InteriorHandleColor IsNot Nothing) Then QV25_ColorFinish_InteriorHandleColorAnswer = Q25_ColorFinish_InteriorHandleColor.CurrentAnswerBackendName
    End Sub
    Public Group7_ColorFinish As QuestionGroup
    Public Q8_ColorFinish_Paint As Question
    Public QV8_ColorFinish_PaintAnswer As String
    Public Q9_ColorFinish_PaintMortiseHandle As Question
    Public QV9_ColorFinish_PaintMortiseHandleAnswer As String
    Public Q10_ColorFinish_InteriorColor As Question
    Public QV10_ColorFinish_InteriorColorAnswer As String
    Public Q11_ColorFinish_PaintColor As Question
    Public QV11_ColorFinish_PaintColorAnswer As String
    Public Q21_ColorFinish_ExteriorColor As Question
    Public QV21_ColorFinish_ExteriorColorAnswer As String
    Public Q25_ColorFinish_InteriorHandleColor As Question
    Public QV25_ColorFinish_InteriorHandleColorAnswer As String

    ''' <summary>
    ''' Frame group with the single Complete Door question, handled by the same local, then parent,
    ''' then answer sequence.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions5()
      If (oWindow Is Nothing) Then Exit Sub

      ' Local lookup first; the parent is consulted only if this leaves Q13 Nothing.
      Group12_Frame = oWindow.QuestionGroups("Frame")
      If (Group12_Frame IsNot Nothing) Then
        Q13_Frame_CompleteDoor = Group12_Frame.Questions("Complete Door")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q13_Frame_CompleteDoor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Stupid_RebuildFindQWillResetQG, Q13_Frame_CompleteDoor)
      End If

      If (Q13_Frame_CompleteDoor IsNot Nothing) Then QV13_Frame_CompleteDoorAnswer = Q13_Frame_CompleteDoor.CurrentAnswerBackendName
    End Sub
    Public Group12_Frame As QuestionGroup
    Public Q13_Frame_CompleteDoor As Question
    Public QV13_Frame_CompleteDoorAnswer As String

    ''' <summary>
    ''' Screen group with three questions; like the other steps, it writes only its own fields.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions6()
      If (oWindow Is Nothing) Then Exit Sub

      Group15_Screen = oWindow.QuestionGroups("Screen")
      If (Group15_Screen IsNot Nothing) Then
        Q16_Screen_ScreenSide = Group15_Screen.Questions("Screen Side")
        Q17_Screen_LumaPanelSetup = Group15_Screen.Questions("Luma Panel Setup")
        Q18_Screen_LumaScreenConfiguration = Group15_Screen.Questions("Luma Screen Configuration")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q16_Screen_ScreenSide Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", Stupid_RebuildFindQWillResetQG, Q16_Screen_ScreenSide)
        If (Q17_Screen_LumaPanelSetup Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", Stupid_RebuildFindQWillResetQG, Q17_Screen_LumaPanelSetup)
        If (Q18_Screen_LumaScreenConfiguration Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", Stupid_RebuildFindQWillResetQG, Q18_Screen_LumaScreenConfiguration)
      End If

      If (Q16_Screen_ScreenSide IsNot Nothing) Then QV16_Screen_ScreenSideAnswer = Q16_Screen_ScreenSide.CurrentAnswerBackendName
      If (Q17_Screen_LumaPanelSetup IsNot Nothing) Then QV17_Screen_LumaPanelSetupAnswer = Q17_Screen_LumaPanelSetup.CurrentAnswerBackendName
      If (Q18_Screen_LumaScreenConfiguration IsNot Nothing) Then QV18_Screen_LumaScreenConfigurationAnswer = Q18_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
    End Sub
    Public Group15_Screen As QuestionGroup
    Public Q16_Screen_ScreenSide As Question
    Public QV16_Screen_ScreenSideAnswer As String
    Public Q17_Screen_LumaPanelSetup As Question
    Public QV17_Screen_LumaPanelSetupAnswer As String
    Public Q18_Screen_LumaScreenConfiguration As Question
    Public QV18_Screen_LumaScreenConfigurationAnswer As String

    ''' <summary>
    ''' Stores the window before any init step, because every step reads oWindow. Passing Nothing is
    ''' accepted and yields a snapshot whose fields stay at their defaults. The init steps touch
    ''' disjoint fields, so their order among themselves does not change the result.
    ''' </summary>
    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitOtherFields()
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
      InitQuestions4()
      InitQuestions5()
      InitQuestions6()
    End Sub
    ''' <summary>
    ''' Starts True while its CF_ partner starts False, so the pair can separate a value not yet set
    ''' from a value set to False. Nothing in this class's constructor changes either flag.
    ''' </summary>
    Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
    Public CF_DoesAssemblyNameContainExteriorRow As Boolean
    ''' <summary>
    ''' Same not-set marker pairing, for the interior flag.
    ''' </summary>
    Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
    Public CF_DoesAssemblyNameContainInteriorRow As Boolean
  End Class

  ''' <summary>
  ''' Smaller snapshot with only Lock Type and Base Color. It has no InitOtherFields, so no series
  ''' id is captured for this kind of window.
  ''' </summary>
  Private Class WindowInfo_WNPC510

    Public oWindow As AWindow

    ''' <summary>
    ''' Same local lookup, parent fallback and answer copy as the Hardware step of the first
    ''' snapshot, limited to Lock Type.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions1()
      If (oWindow Is Nothing) Then Exit Sub

      Group1_Hardware = oWindow.QuestionGroups("Hardware")
      If (Group1_Hardware IsNot Nothing) Then
        Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q2_Hardware_LockType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Stupid_RebuildFindQWillResetQG, Q2_Hardware_LockType)
      End If

      If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
    End Sub
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_LockType As Question
    Public QV2_Hardware_LockTypeAnswer As String

    ''' <summary>
    ''' Here the Base Color group contributes only the Base Color question, unlike the first
    ''' snapshot, which also reads the aluminum colors.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions2()
      If (oWindow Is Nothing) Then Exit Sub

      Group3_BaseColor = oWindow.QuestionGroups("Base Color")
      If (Group3_BaseColor IsNot Nothing) Then
        Q4_BaseColor_BaseColor = Group3_BaseColor.Questions("Base Color")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q4_BaseColor_BaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Stupid_RebuildFindQWillResetQG, Q4_BaseColor_BaseColor)
      End If

      If (Q4_BaseColor_BaseColor IsNot Nothing) Then QV4_BaseColor_BaseColorAnswer = Q4_BaseColor_BaseColor.CurrentAnswerBackendName
    End Sub
    Public Group3_BaseColor As QuestionGroup
    Public Q4_BaseColor_BaseColor As Question
    Public QV4_BaseColor_BaseColorAnswer As String

    ''' <summary>
    ''' Runs both steps in order after storing the window; with a Nothing window both exit
    ''' immediately.
    ''' </summary>
    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitQuestions1()
      InitQuestions2()
    End Sub
  End Class

  Partial Private Class WindowInfo_WNPC499

    ''' <summary>
    ''' Window read by this snapshot's init methods; each exits at once when it is Nothing.
    ''' </summary>
    Public oWindow As AWindow

    ''' <summary>
    ''' Besides the series id, this variant also copies BaseProductType into iBasePType.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitOtherFields()
      If (oWindow Is Nothing) Then Exit Sub
      iSeriesID = oWindow.SeriesID
      iBasePType = oWindow.BaseProductType
    End Sub
    Public iSeriesID As Integer

    ''' <summary>
    ''' Hardware step for this variant adds Keyed Option and reads a different set of questions. As
    ''' a result, fields with the same label carry different numeric prefixes than in the first
    ''' snapshot; for example, Lock Color is Q18 here and Q22 there.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions1()
      If (oWindow Is Nothing) Then Exit Sub

      Group1_Hardware = oWindow.QuestionGroups("Hardware")
      If (Group1_Hardware IsNot Nothing) Then
        Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
        Q7_Hardware_KeyedOption = Group1_Hardware.Questions("Keyed Option")
        Q15_Hardware_LumaExteriorHandleColor = Group1_Hardware.Questions("Luma Exterior Handle Color")
        Q18_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
        Q20_Hardware_LumaInteriorHandleColor = Group1_Hardware.Questions("Luma Interior Handle Color")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        ' Each fallback checks only its own field. If the window's Hardware group supplied Lock
        ' Type but not Keyed Option, only Keyed Option is sought on the parent.
        If (Q2_Hardware_LockType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Stupid_RebuildFindQWillResetQG, Q2_Hardware_LockType)
        If (Q7_Hardware_KeyedOption Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", Stupid_RebuildFindQWillResetQG, Q7_Hardware_KeyedOption)
        If (Q15_Hardware_LumaExteriorHandleColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", Stupid_RebuildFindQWillResetQG, Q15_Hardware_LumaExteriorHandleColor)
        If (Q18_Hardware_LockColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", Stupid_RebuildFindQWillResetQG, Q18_Hardware_LockColor)
        If (Q20_Hardware_LumaInteriorHandleColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", Stupid_RebuildFindQWillResetQG, Q20_Hardware_LumaInteriorHandleColor)
      End If

      If (Q2_Hardware_LockType IsNot Nothing) Then QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
      If (Q7_Hardware_KeyedOption IsNot Nothing) Then QV7_Hardware_KeyedOptionAnswer = Q7_Hardware_KeyedOption.CurrentAnswerBackendName
      If (Q15_Hardware_LumaExteriorHandleColor IsNot Nothing) Then QV15_Hardware_LumaExteriorHandleColorAnswer = Q15_Hardware_LumaExteriorHandleColor.CurrentAnswerBackendName
      If (Q18_Hardware_LockColor IsNot Nothing) Then QV18_Hardware_LockColorAnswer = Q18_Hardware_LockColor.CurrentAnswerBackendName
      If (Q20_Hardware_LumaInteriorHandleColor IsNot Nothing) Then QV20_Hardware_LumaInteriorHandleColorAnswer = Q20_Hardware_LumaInteriorHandleColor.CurrentAnswerBackendName
    End Sub
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_LockType As Question
    Public QV2_Hardware_LockTypeAnswer As String
    Public Q7_Hardware_KeyedOption As Question
    Public QV7_Hardware_KeyedOptionAnswer As String
    Public Q15_Hardware_LumaExteriorHandleColor As Question
    Public QV15_Hardware_LumaExteriorHandleColorAnswer As String
    Public Q18_Hardware_LockColor As Question
    Public QV18_Hardware_LockColorAnswer As String
    Public Q20_Hardware_LumaInteriorHandleColor As Question
    Public QV20_Hardware_LumaInteriorHandleColorAnswer As String

    ''' <summary>
    ''' Color / Finish step reading four questions; Paint Mortise Handle and Interior Handle Color,
    ''' read by the first snapshot, are not read here.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions2()
      If (oWindow Is Nothing) Then Exit Sub

      Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
      If (Group3_ColorFinish IsNot Nothing) Then
        Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
        Q16_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
        Q17_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
        Q21_ColorFinish_InteriorColor = Group3_ColorFinish.Questions("Interior Color")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q4_ColorFinish_Paint Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", Stupid_RebuildFindQWillResetQG, Q4_ColorFinish_Paint)
        If (Q16_ColorFinish_ExteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", Stupid_RebuildFindQWillResetQG, Q16_ColorFinish_ExteriorColor)
        If (Q17_ColorFinish_PaintColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", Stupid_RebuildFindQWillResetQG, Q17_ColorFinish_PaintColor)
        If (Q21_ColorFinish_InteriorColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", Stupid_RebuildFindQWillResetQG, Q21_ColorFinish_InteriorColor)
      End If

      If (Q4_ColorFinish_Paint IsNot Nothing) Then QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
      If (Q16_ColorFinish_ExteriorColor IsNot Nothing) Then QV16_ColorFinish_ExteriorColorAnswer = Q16_ColorFinish_ExteriorColor.CurrentAnswerBackendName
      If (Q17_ColorFinish_PaintColor IsNot Nothing) Then QV17_ColorFinish_PaintColorAnswer = Q17_ColorFinish_PaintColor.CurrentAnswerBackendName
      If (Q21_ColorFinish_InteriorColor IsNot Nothing) Then QV21_ColorFinish_InteriorColorAnswer = Q21_ColorFinish_InteriorColor.CurrentAnswerBackendName
    End Sub
    Public Group3_ColorFinish As QuestionGroup
    Public Q4_ColorFinish_Paint As Question
    Public QV4_ColorFinish_PaintAnswer As String
    Public Q16_ColorFinish_ExteriorColor As Question
    Public QV16_ColorFinish_ExteriorColorAnswer As String
    Public Q17_ColorFinish_PaintColor As Question
    Public QV17_ColorFinish_PaintColorAnswer As String
    Public Q21_ColorFinish_InteriorColor As Question
    Public QV21_ColorFinish_InteriorColorAnswer As String

    ''' <summary>
    ''' Base Color step reading only the two aluminum color questions; this variant has no plain
    ''' Base Color question.
    ''' </summary>
    <JitInPKCaching()> Private Sub InitQuestions3()
      If (oWindow Is Nothing) Then Exit Sub

      Group5_BaseColor = oWindow.QuestionGroups("Base Color")
      If (Group5_BaseColor IsNot Nothing) Then
        ' Both aluminum questions come from the same group, so a missing Base Color group sends
        ' both to the parent lookup together.
        Q6_BaseColor_ExteriorAluminumBaseColor = Group5_BaseColor.Questions("Exterior Aluminum Base Color")
        Q19_BaseColor_InteriorAluminumBaseColor = Group5_BaseColor.Questions("Interior Aluminum Base Color")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim Stupid_RebuildFindQWillResetQG As QuestionGroup = Nothing
        If (Q6_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", Stupid_RebuildFindQWillResetQG, Q6_BaseColor_ExteriorAluminumBaseColor)
        If (Q19_BaseColor_InteriorAluminumBaseColor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Stupid_RebuildFindQWillResetQG, Q19_BaseColor_InteriorAluminumBaseColor)
      End If

      If (Q6_BaseColor_ExteriorAluminumBaseColor IsNot Nothing) Then QV6_BaseColor_ExteriorAluminumBaseColorAnswer = Q6_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
      If (Q19_BaseColor_InteriorAluminumBaseColor IsNot Nothing) Then QV19_BaseColor_InteriorAluminumBaseColorAnswer = Q19_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
    End Sub
    Public Group5_BaseColor As QuestionGroup
    Public Q6_BaseColor_ExteriorAluminumBaseColor As Question
    Public QV6_BaseColor_ExteriorAluminumBaseColorAnswer As String
    Public Q19_BaseColor_InteriorAluminumBaseColor As Question
    Public QV19_BaseColor_InteriorAluminumBaseColorAnswer As String

    ''' <summary>
    ''' Unlike the first snapshot, these flags have no not-set companion, so each simply starts
    ''' False.
    ''' </summary>
    Public CF_DoesAssemblyNameContainExteriorRow As Boolean
    Public CF_DoesAssemblyNameContainInteriorRow As Boolean
    ''' <summary>
    ''' Screen group fields, including a 2Plus2 panel setup question, follow the same layout of
    ''' group, question and cached answer; none of the init methods above assigns them.
    ''' </summary>
    Public Group8_Screen As QuestionGroup
    Public Q9_Screen_ScreenSide As Question
    Public QV9_Screen_ScreenSideAnswer As String
    Public Q12_Screen_2Plus2PanelSetup As Question
    Public QV12_Screen_2Plus2PanelSetupAnswer As String
    Public Q22_Screen_LumaPanelSetup As Question
    Public QV22_Screen_LumaPanelSetupAnswer As String
    ''' <summary>
    ''' Unit Type group field with its Operating Panel Exterior View question and cached answer, in
    ''' the same layout.
    ''' </summary>
    Public Group10_UnitType As QuestionGroup
    Public Q11_UnitType_OperatingPanelExteriorView As Question
    Public QV11_UnitType_OperatingPanelExteriorViewAnswer As String
    ''' <summary>
    ''' Frame group with Complete Door and its cached answer string, which holds Nothing until
    ''' assigned.
    ''' </summary>
    Public Group13_Frame As QuestionGroup
    Public Q14_Frame_CompleteDoor As Question
    Public QV14_Frame_CompleteDoorAnswer As String

  End Class

#End Region

End Class
