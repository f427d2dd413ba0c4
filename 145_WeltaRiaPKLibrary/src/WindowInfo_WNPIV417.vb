' Builds read-once snapshots of model objects. WindowInfo_WNPIV417 gathers a window's question
' groups, questions, answer backend names and dimension values; GrilleAppInfo_WNPIV417 keeps a
' grille app's GAI; WindowSetInfo_WNPIV417 keeps a window set's Facing dimension. Each class
' receives its source object in the constructor, stores it in a field, and at once runs init
' routines that read that field, so the fields are filled when construction returns. Questions are
' sought in the window's own group first and in the parent window only when still missing. Answers
' and values are copied as Strings and Singles, so later edits to the model do not reach an
' existing snapshot.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Partial Private Class WindowInfo_WNPIV417

#Region "Storage for block WNPIV417 of 'bom_assign_params'"

    ''' <summary>
    ''' Every init routine in this class returns at once when this field is Nothing. A Nothing
    ''' window therefore yields an object whose fields keep their declared defaults: Nothing for
    ''' groups, questions and answers, True for the CFNotSet_ flags, and -1 for dimension values.
    ''' </summary>
    Public oWindow As AWindow

    Public iShape As WindowTypes
    Public iPType As ProductTypes
    Public iPConf As ProductConfigurations

    ' CAD_SW CFNotSet
    Public CFNotSet_ICAP215 As Boolean = True
    ''' <summary>
    ''' Like CFNotSet_ICAP215 above, each CFNotSet_ flag here starts True and has no CF_ partner in
    ''' this class. None of the question or dimension routines below assign them.
    ''' </summary>
    Public CFNotSet_ICAP220 As Boolean = True
    Public CFNotSet_AcI621Cf As Boolean = True
    Public CFNotSet_AcI621Csa As Boolean = True
    Public CFNotSet_IsWindowFacingVisible As Boolean = True
    Public CFNotSet_IsMainUnitSeriesID19 As Boolean = True
    Public CFNotSet_IsMainUnitSeriesID24 As Boolean = True
    Public CFNotSet_AcI578Crectangle As Boolean = True
    Public CFNotSet_IsGlassMouldingShaped As Boolean = True
    Public CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean = True
    Public CFNotSet_AcI799Cpto As Boolean = True

    ' QG Sidelite Panel in Q Group 12
    Public Group12_SidelitePanel As QuestionGroup
    ' Q Sidelite Executive Panel in Q Group 12
    Public Q13_SidelitePanel_SideliteExecutivePanel As Question
    ''' <summary>
    ''' Each Question field has a String partner that holds its CurrentAnswerBackendName, copied
    ''' once during construction. The string stays Nothing when the question is found neither on the
    ''' window nor on its parent, and the same pairing holds for every QV field below.
    ''' </summary>
    Public QV13_SidelitePanel_SideliteExecutivePanelAnswer As String
    ' Q Sidelite Glass Family in Q Group 12
    Public Q23_SidelitePanel_SideliteGlassFamily As Question
    Public QV23_SidelitePanel_SideliteGlassFamilyAnswer As String
    ' Q Sidelite Standard Glazing Type in Q Group 12
    Public Q24_SidelitePanel_SideliteStandardGlazingType As Question
    Public QV24_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
    ' Q Sidelite Standard Glazing Method in Q Group 12
    Public Q26_SidelitePanel_SideliteStandardGlazingMethod As Question
    Public QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
    ' Q Sidelite Standard Glass Strength in Q Group 12
    Public Q28_SidelitePanel_SideliteStandardGlassStrength As Question
    Public QV28_SidelitePanel_SideliteStandardGlassStrengthAnswer As String
    ' Q Sidelite Glass Size in Q Group 12
    Public Q30_SidelitePanel_SideliteGlassSize As Question
    Public QV30_SidelitePanel_SideliteGlassSizeAnswer As String
    ' Q Sidelite Glass Moulding in Q Group 12
    Public Q36_SidelitePanel_SideliteGlassMoulding As Question
    Public QV36_SidelitePanel_SideliteGlassMouldingAnswer As String
    ' Q Sidelite Caming Options in Q Group 12
    Public Q39_SidelitePanel_SideliteCamingOptions As Question
    Public QV39_SidelitePanel_SideliteCamingOptionsAnswer As String
    ' Q Steel Sidelite Style in Q Group 12
    Public Q41_SidelitePanel_SteelSideliteStyle As Question
    Public QV41_SidelitePanel_SteelSideliteStyleAnswer As String
    ' Q Fiberglass Sidelite Manufacturer in Q Group 12
    Public Q43_SidelitePanel_FiberglassSideliteManufacturer As Question
    Public QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer As String
    ' Q Sidelite Prestige Moulding Style in Q Group 12
    Public Q52_SidelitePanel_SidelitePrestigeMouldingStyle As Question
    Public QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String

    ' QG Frame in Q Group 15
    Public Group15_Frame As QuestionGroup
    ' Q Interior Frame Material in Q Group 15
    Public Q16_Frame_InteriorFrameMaterial As Question
    Public QV16_Frame_InteriorFrameMaterialAnswer As String
    ' Q Brickmould or Nail Fin in Q Group 15
    Public Q17_Frame_BrickmouldorNailFin As Question
    Public QV17_Frame_BrickmouldorNailFinAnswer As String
    ' Q Base Jamb Depth in Q Group 15
    Public Q54_Frame_BaseJambDepth As Question
    Public QV54_Frame_BaseJambDepthAnswer As String
    ' Q Frame Thickness in Q Group 15
    Public Q55_Frame_FrameThickness As Question
    Public QV55_Frame_FrameThicknessAnswer As String

    ' QG Color / Finish in Q Group 18
    Public Group18_ColorFinish As QuestionGroup
    ' Q Frame Options Color in Q Group 18
    Public Q19_ColorFinish_FrameOptionsColor As Question
    Public QV19_ColorFinish_FrameOptionsColorAnswer As String
    ' Q Staining mode in Q Group 18
    Public Q47_ColorFinish_Stainingmode As Question
    Public QV47_ColorFinish_StainingmodeAnswer As String
    ' Q Stain Color in Q Group 18
    Public Q48_ColorFinish_StainColor As Question
    Public QV48_ColorFinish_StainColorAnswer As String

    ' QG Glass in Q Group 49
    Public Group49_Glass As QuestionGroup
    ' Q Glass Type in Q Group 49
    Public Q50_Glass_GlassType As Question
    Public QV50_Glass_GlassTypeAnswer As String

    ' D Panel Height
    Public D9_PanelHeightFree As Dimension
    ''' <summary>
    ''' -1 is only the starting value. It remains when FindDimension leaves D9_PanelHeightFree
    ''' Nothing, and is replaced by the dimension's Value otherwise; DV14 and DV53 below follow the
    ''' same rule.
    ''' </summary>
    Public DV9_PanelHeightValue As Single = -1
    ' D Frame Short Side
    Public D14_FrameShortSideFree As Dimension
    Public DV14_FrameShortSideValue As Single = -1
    ' D Frame Height
    Public D53_FrameHeightFree As Dimension
    Public DV53_FrameHeightValue As Single = -1

#End Region

#Region "Init routines for block WNPIV417 of 'bom_assign_params'"

#Region "Init routines for question group Sidelite Panel"

    'InitQuestions4
    <JitInPKCaching()> Private Sub InitQuestions4()
      ' Without a window even the parent fallback is skipped, because that fallback is reached
      ' through oWindow.ParentWindow.
      If oWindow Is Nothing Then Exit Sub

      ' The window's own Sidelite Panel group is tried first, and its Questions collection is read
      ' only when the group exists. A missing group therefore leaves all eleven questions Nothing
      ' and hands each of them to the parent search below.
      Group12_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
      If Group12_SidelitePanel IsNot Nothing Then
        Q13_SidelitePanel_SideliteExecutivePanel = Group12_SidelitePanel.Questions.Item("Sidelite Executive Panel")
        Q23_SidelitePanel_SideliteGlassFamily = Group12_SidelitePanel.Questions.Item("Sidelite Glass Family")
        Q24_SidelitePanel_SideliteStandardGlazingType = Group12_SidelitePanel.Questions.Item("Sidelite Standard Glazing Type")
        Q26_SidelitePanel_SideliteStandardGlazingMethod = Group12_SidelitePanel.Questions.Item("Sidelite Standard Glazing Method")
        Q28_SidelitePanel_SideliteStandardGlassStrength = Group12_SidelitePanel.Questions.Item("Sidelite Standard Glass Strength")
        Q30_SidelitePanel_SideliteGlassSize = Group12_SidelitePanel.Questions.Item("Sidelite Glass Size")
        Q36_SidelitePanel_SideliteGlassMoulding = Group12_SidelitePanel.Questions.Item("Sidelite Glass Moulding")
        Q39_SidelitePanel_SideliteCamingOptions = Group12_SidelitePanel.Questions.Item("Sidelite Caming Options")
        Q41_SidelitePanel_SteelSideliteStyle = Group12_SidelitePanel.Questions.Item("Steel Sidelite Style")
        Q43_SidelitePanel_FiberglassSideliteManufacturer = Group12_SidelitePanel.Questions.Item("Fiberglass Sidelite Manufacturer")
        Q52_SidelitePanel_SidelitePrestigeMouldingStyle = Group12_SidelitePanel.Questions.Item("Sidelite Prestige Moulding Style")
      End If

      ' Each question still Nothing is searched on the parent by group and question name, so a
      ' question found locally is never replaced by the parent's. dummy_group is passed to every
      ' call, and its contents are not read afterwards.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim dummy_group As QuestionGroup = Nothing
        If Q13_SidelitePanel_SideliteExecutivePanel Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", dummy_group, Q13_SidelitePanel_SideliteExecutivePanel)
        End If
        If Q23_SidelitePanel_SideliteGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", dummy_group, Q23_SidelitePanel_SideliteGlassFamily)
        End If
        If Q24_SidelitePanel_SideliteStandardGlazingType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", dummy_group, Q24_SidelitePanel_SideliteStandardGlazingType)
        End If
        If Q26_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", dummy_group, Q26_SidelitePanel_SideliteStandardGlazingMethod)
        End If
        If Q28_SidelitePanel_SideliteStandardGlassStrength Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glass Strength", dummy_group, Q28_SidelitePanel_SideliteStandardGlassStrength)
        End If
        If Q30_SidelitePanel_SideliteGlassSize Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", dummy_group, Q30_SidelitePanel_SideliteGlassSize)
        End If
        If Q36_SidelitePanel_SideliteGlassMoulding Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", dummy_group, Q36_SidelitePanel_SideliteGlassMoulding)
        End If
        If Q39_SidelitePanel_SideliteCamingOptions Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Caming Options", dummy_group, Q39_SidelitePanel_SideliteCamingOptions)
        End If
        If Q41_SidelitePanel_SteelSideliteStyle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", dummy_group, Q41_SidelitePanel_SteelSideliteStyle)
        End If
        If Q43_SidelitePanel_FiberglassSideliteManufacturer Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Manufacturer", dummy_group, Q43_SidelitePanel_FiberglassSideliteManufacturer)
        End If
        If Q52_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", dummy_group, Q52_SidelitePanel_SidelitePrestigeMouldingStyle)
        End If
      End If

      ' Answers are read only after both lookup stages, so a question the parent supplied also
      ' fills its answer. For example, if Sidelite Glass Size is absent locally but present on the
      ' parent, QV30 takes the parent question's backend name; if neither has it, QV30 stays
      ' Nothing.
      If Q13_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then QV13_SidelitePanel_SideliteExecutivePanelAnswer = Q13_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
      If Q23_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV23_SidelitePanel_SideliteGlassFamilyAnswer = Q23_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
      If Q24_SidelitePanel_SideliteStandardGlazingType IsNot Nothing Then QV24_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q24_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
      If Q26_SidelitePanel_SideliteStandardGlazingMethod IsNot Nothing Then QV26_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q26_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
      If Q28_SidelitePanel_SideliteStandardGlassStrength IsNot Nothing Then QV28_SidelitePanel_SideliteStandardGlassStrengthAnswer = Q28_SidelitePanel_SideliteStandardGlassStrength.CurrentAnswerBackendName
      If Q30_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV30_SidelitePanel_SideliteGlassSizeAnswer = Q30_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
      If Q36_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then QV36_SidelitePanel_SideliteGlassMouldingAnswer = Q36_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
      If Q39_SidelitePanel_SideliteCamingOptions IsNot Nothing Then QV39_SidelitePanel_SideliteCamingOptionsAnswer = Q39_SidelitePanel_SideliteCamingOptions.CurrentAnswerBackendName
      If Q41_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV41_SidelitePanel_SteelSideliteStyleAnswer = Q41_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
      If Q43_SidelitePanel_FiberglassSideliteManufacturer IsNot Nothing Then QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer = Q43_SidelitePanel_FiberglassSideliteManufacturer.CurrentAnswerBackendName
      If Q52_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then QV52_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q52_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
    End Sub
#End Region

#Region "Init routines for question group Frame"

    'InitQuestions5
    <JitInPKCaching()> Private Sub InitQuestions5()
      ' The Frame group goes through the same three stages: local lookup of four questions, a
      ' parent search for those still Nothing, then copying of the answers.
      If oWindow Is Nothing Then Exit Sub

      Group15_Frame = oWindow.QuestionGroups.Item("Frame")
      If Group15_Frame IsNot Nothing Then
        Q16_Frame_InteriorFrameMaterial = Group15_Frame.Questions.Item("Interior Frame Material")
        Q17_Frame_BrickmouldorNailFin = Group15_Frame.Questions.Item("Brickmould or Nail Fin")
        Q54_Frame_BaseJambDepth = Group15_Frame.Questions.Item("Base Jamb Depth")
        Q55_Frame_FrameThickness = Group15_Frame.Questions.Item("Frame Thickness")
      End If

      If oWindow.ParentWindow IsNot Nothing Then
        Dim dummy_group As QuestionGroup = Nothing
        If Q16_Frame_InteriorFrameMaterial Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummy_group, Q16_Frame_InteriorFrameMaterial)
        End If
        If Q17_Frame_BrickmouldorNailFin Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", dummy_group, Q17_Frame_BrickmouldorNailFin)
        End If
        If Q54_Frame_BaseJambDepth Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", dummy_group, Q54_Frame_BaseJambDepth)
        End If
        If Q55_Frame_FrameThickness Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", dummy_group, Q55_Frame_FrameThickness)
        End If
      End If

      ' Suppose the window's Frame group exists but lacks Base Jamb Depth, and there is no parent
      ' window. Then Q54 and QV54 both stay Nothing, while the other three Frame answers are still
      ' filled.
      If Q16_Frame_InteriorFrameMaterial IsNot Nothing Then QV16_Frame_InteriorFrameMaterialAnswer = Q16_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
      If Q17_Frame_BrickmouldorNailFin IsNot Nothing Then QV17_Frame_BrickmouldorNailFinAnswer = Q17_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
      If Q54_Frame_BaseJambDepth IsNot Nothing Then QV54_Frame_BaseJambDepthAnswer = Q54_Frame_BaseJambDepth.CurrentAnswerBackendName
      If Q55_Frame_FrameThickness IsNot Nothing Then QV55_Frame_FrameThicknessAnswer = Q55_Frame_FrameThickness.CurrentAnswerBackendName
    End Sub
#End Region

#Region "Init routines for question group Color / Finish"

    'InitQuestions6
    <JitInPKCaching()> Private Sub InitQuestions6()
      If oWindow Is Nothing Then Exit Sub

      Group18_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
      If Group18_ColorFinish IsNot Nothing Then
        Q19_ColorFinish_FrameOptionsColor = Group18_ColorFinish.Questions.Item("Frame Options Color")
        Q47_ColorFinish_Stainingmode = Group18_ColorFinish.Questions.Item("Staining mode")
        Q48_ColorFinish_StainColor = Group18_ColorFinish.Questions.Item("Stain Color")
      End If

      If oWindow.ParentWindow IsNot Nothing Then
        Dim dummy_group As QuestionGroup = Nothing
        If Q19_ColorFinish_FrameOptionsColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", dummy_group, Q19_ColorFinish_FrameOptionsColor)
        End If
        If Q47_ColorFinish_Stainingmode Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", dummy_group, Q47_ColorFinish_Stainingmode)
        End If
        If Q48_ColorFinish_StainColor Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain Color", dummy_group, Q48_ColorFinish_StainColor)
        End If
      End If

      ' Staining mode and Stain Color are copied independently, so one can be filled while the
      ' other stays Nothing.
      If Q19_ColorFinish_FrameOptionsColor IsNot Nothing Then QV19_ColorFinish_FrameOptionsColorAnswer = Q19_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
      If Q47_ColorFinish_Stainingmode IsNot Nothing Then QV47_ColorFinish_StainingmodeAnswer = Q47_ColorFinish_Stainingmode.CurrentAnswerBackendName
      If Q48_ColorFinish_StainColor IsNot Nothing Then QV48_ColorFinish_StainColorAnswer = Q48_ColorFinish_StainColor.CurrentAnswerBackendName
    End Sub
#End Region

#Region "Init routines for question group Glass"

    'InitQuestions7
    <JitInPKCaching()> Private Sub InitQuestions7()
      If oWindow Is Nothing Then Exit Sub

      ' Glass holds a single question here, so the parent search runs only when the window's own
      ' Glass group is missing or does not supply Glass Type.
      Group49_Glass = oWindow.QuestionGroups.Item("Glass")
      If Group49_Glass IsNot Nothing Then
        Q50_Glass_GlassType = Group49_Glass.Questions.Item("Glass Type")
      End If

      If oWindow.ParentWindow IsNot Nothing Then
        Dim dummy_group As QuestionGroup = Nothing
        If Q50_Glass_GlassType Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", dummy_group, Q50_Glass_GlassType)
        End If
      End If

      ' Glass Type's answer is copied only after the parent search, so QV50 reflects whichever
      ' source supplied the question.
      If Q50_Glass_GlassType IsNot Nothing Then QV50_Glass_GlassTypeAnswer = Q50_Glass_GlassType.CurrentAnswerBackendName
    End Sub
#End Region


#Region "Init routines for dimensions"

    'InitDimensions
    <JitInPKCaching()> Private Sub InitDimensions()
      ' Dimensions are resolved on the window only, with no parent fallback. Each Value is copied
      ' right after its own lookup, so a missing dimension does not affect the others. For
      ' example, a found Frame Height of 80 sets DV53_FrameHeightValue to 80, while an unfound
      ' Frame Short Side leaves DV14_FrameShortSideValue at -1.
      If oWindow Is Nothing Then Exit Sub

      'D9_PanelHeightFree
      oWindow.FindDimension("Panel Height", D9_PanelHeightFree)
      If D9_PanelHeightFree IsNot Nothing Then DV9_PanelHeightValue = D9_PanelHeightFree.Value

      'D14_FrameShortSideFree
      oWindow.FindDimension("Frame Short Side", D14_FrameShortSideFree)
      If D14_FrameShortSideFree IsNot Nothing Then DV14_FrameShortSideValue = D14_FrameShortSideFree.Value

      'D53_FrameHeightFree
      oWindow.FindDimension("Frame Height", D53_FrameHeightFree)
      If D53_FrameHeightFree IsNot Nothing Then DV53_FrameHeightValue = D53_FrameHeightFree.Value

    End Sub
#End Region


    ''' <summary>
    ''' oWindow is stored before any call because the init routines read the field, not the
    ''' parameter. The calls then run in a fixed order, with the question groups resolved before the
    ''' dimensions.
    ''' </summary>
    <JitInPKCaching()> Public Sub New(
       ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      Call InitOtherFields()
      Call InitQuestions1()
      Call InitQuestions2()
      Call InitQuestions3()
      Call InitQuestions4()
      Call InitQuestions5()
      Call InitQuestions6()
      Call InitQuestions7()
      Call InitDimensions()
    End Sub

#End Region

  End Class

  ''' <summary>
  ''' Snapshot of one grille app: the constructor stores it and copies its GAI into iGAI once.
  ''' </summary>
  Private Class GrilleAppInfo_WNPIV417

#Region "Storage for block WNPIV417 of 'bom_assign_params'"

    Public ga As AGrilleApp

    ''' <summary>
    ''' Stays 0, the Integer default, when the grille app passed to the constructor is Nothing.
    ''' </summary>
    Public iGAI As Integer

#End Region

#Region "Init routines for block WNPIV417 of 'bom_assign_params'"

#Region "Init routines for grille apps"


    <JitInPKCaching()> Private Sub InitOtherFields()
      If ga Is Nothing Then Exit Sub

      ' GAI is copied as a plain Integer, so later changes on the grille app do not reach iGAI.
      iGAI = ga.GAI
    End Sub

#End Region


    <JitInPKCaching()> Public Sub New(
     ByVal ga As AGrilleApp)

      ' Stored before InitOtherFields because that routine reads the field and returns early while
      ' it is Nothing.
      Me.ga = ga

      Call InitOtherFields()
    End Sub

#End Region

  End Class

  ''' <summary>
  ''' Snapshot of a window set's Facing dimension, read once when the object is constructed.
  ''' </summary>
  Private Class WindowSetInfo_WNPIV417

#Region "Storage for block WNPIV417 of 'bom_assign_params'"

    Public windowSet As AWindowSet

    ' D Facing
    Public D33_FacingFree As Dimension
    Public DV33_FacingValue As Single = -1
    ''' <summary>
    ''' Loaded from the same "Facing" entry as D33_FacingFree. D33 keeps the numeric Value, while
    ''' D34 keeps the CurrentAnswerBackendName.
    ''' </summary>
    Public D34_Facing As Dimension
    Public DV34_FacingAnswer As String

#End Region

#Region "Init routines for block WNPIV417 of 'bom_assign_params'"

#Region "Init routines for dimensions"

    <JitInPKCaching()> Private Sub InitDimensions()
      ' A Nothing set leaves DV33_FacingValue at -1 and DV34_FacingAnswer at Nothing.
      If windowSet Is Nothing Then Exit Sub

      'D33_FacingFree
      D33_FacingFree = windowSet.Dimensions.Item("Facing")
      ' The set's Dimensions collection is read directly, with no FindDimension helper and no
      ' parent fallback. If Facing is absent, DV33 stays -1 and DV34 below stays Nothing.
      If D33_FacingFree IsNot Nothing Then DV33_FacingValue = D33_FacingFree.Value

      'D34_Facing
      D34_Facing = windowSet.Dimensions.Item("Facing")
      If D34_Facing IsNot Nothing Then DV34_FacingAnswer = D34_Facing.CurrentAnswerBackendName

    End Sub
#End Region


    <JitInPKCaching()> Public Sub New(
       ByVal windowSet As AWindowSet)
      ' Stored first because InitDimensions reads the field rather than the parameter.
      Me.windowSet = windowSet

      Call InitDimensions()
    End Sub

#End Region

  End Class

End Class
