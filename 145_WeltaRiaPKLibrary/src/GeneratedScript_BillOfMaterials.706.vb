Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Partial Private Class WindowInfo_WNAIV1085

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitOtherFields()

      InitQuestions1()
      InitQuestions2()
      InitQuestions3()


    End Sub

  End Class

  ''' <summary>
  ''' Reads the Hardware "Mail Slot" answer of one window, taking the question from the product
  ''' definition through ParentWindow only when the window has none.
  ''' </summary>
  Private Class WindowInfo_WNAIV246

    Public oWindow As AWindow  'the window for which the info applies
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      ' Stored before InitQuestions1 runs, because that method reads oWindow. A Nothing window
      ' is accepted: the Init step returns early and every question and answer field stays
      ' Nothing.
      Me.oWindow = oWindow

      InitQuestions1()

    End Sub
    'Start - Questions
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_MailSlot As Question
    Public QV2_Hardware_MailSlotAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      ' MarkMemory runs before the Nothing check, so it is called even when there is no window.
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      ' Group1_Hardware holds only the window's own group. When the question comes from
      ' ParentWindow below, the group found there goes into oTmpQGroup, so this field can stay
      ' Nothing while Q2_Hardware_MailSlot is set.
      Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
      If Group1_Hardware IsNot Nothing Then
        Q2_Hardware_MailSlot = Group1_Hardware.Questions.Item("Mail Slot")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        ' The product definition is searched only for a question the window itself lacks, so an
        ' answer on the window always wins. oTmpQGroup only receives the group FindQuestion
        ' finds and is not kept.
        If Q2_Hardware_MailSlot Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", oTmpQGroup, Q2_Hardware_MailSlot)

      End If


      ' The answer is copied once, at construction. If the question's answer changes later this
      ' string keeps the old value; Q2_Hardware_MailSlot can be read again for the current one.
      ' It stays Nothing when neither the window nor ParentWindow has the question.
      If Q2_Hardware_MailSlot IsNot Nothing Then QV2_Hardware_MailSlotAnswer = Q2_Hardware_MailSlot.CurrentAnswerBackendName

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Reads the mail slot panel number and centering answers of one window; each question falls
  ''' back to ParentWindow separately.
  ''' </summary>
  Private Class WindowInfo_WNAIV247

    Public oWindow As AWindow  'the window for which the info applies
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitQuestions1()

    End Sub
    'Start - Questions
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_MailSlotPanelNumber As Question
    Public QV2_Hardware_MailSlotPanelNumberAnswer As String
    Public Q3_Hardware_MailSlotCenteredabouttheWidth As Question
    Public QV3_Hardware_MailSlotCenteredabouttheWidthAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
      If Group1_Hardware IsNot Nothing Then
        Q2_Hardware_MailSlotPanelNumber = Group1_Hardware.Questions.Item("Mail Slot Panel Number")
        Q3_Hardware_MailSlotCenteredabouttheWidth = Group1_Hardware.Questions.Item("Mail Slot Centered about the Width")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        ' Both lookups share oTmpQGroup; the second call overwrites what the first stored, which
        ' does not matter because only the question arguments are kept.
        If Q2_Hardware_MailSlotPanelNumber Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Panel Number", oTmpQGroup, Q2_Hardware_MailSlotPanelNumber)
        ' Each question is searched for on its own, so one can come from the window and the
        ' other from the product definition.
        If Q3_Hardware_MailSlotCenteredabouttheWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Centered about the Width", oTmpQGroup, Q3_Hardware_MailSlotCenteredabouttheWidth)

      End If


      If Q2_Hardware_MailSlotPanelNumber IsNot Nothing Then QV2_Hardware_MailSlotPanelNumberAnswer = Q2_Hardware_MailSlotPanelNumber.CurrentAnswerBackendName
      If Q3_Hardware_MailSlotCenteredabouttheWidth IsNot Nothing Then QV3_Hardware_MailSlotCenteredabouttheWidthAnswer = Q3_Hardware_MailSlotCenteredabouttheWidth.CurrentAnswerBackendName

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Same lookup as WindowInfo_WNAIV246, with its own copy of the answer.
  ''' </summary>
  Private Class WindowInfo_WNAIV579

    Public oWindow As AWindow  'the window for which the info applies
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitQuestions1()

    End Sub
    'Start - Questions
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_MailSlot As Question
    Public QV2_Hardware_MailSlotAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
      If Group1_Hardware IsNot Nothing Then
        Q2_Hardware_MailSlot = Group1_Hardware.Questions.Item("Mail Slot")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_Hardware_MailSlot Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", oTmpQGroup, Q2_Hardware_MailSlot)

      End If


      If Q2_Hardware_MailSlot IsNot Nothing Then QV2_Hardware_MailSlotAnswer = Q2_Hardware_MailSlot.CurrentAnswerBackendName

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Reads the Unit Type "Mastergrain Frame" answer of one window, with the same window-first,
  ''' product-definition-second search.
  ''' </summary>
  Private Class WindowInfo_WNAIV1043

    Public oWindow As AWindow  'the window for which the info applies
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitQuestions1()

    End Sub
    'Start - Questions
    Public Group1_UnitType As QuestionGroup
    Public Q2_UnitType_MastergrainFrame As Question
    Public QV2_UnitType_MastergrainFrameAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
      If Group1_UnitType IsNot Nothing Then
        Q2_UnitType_MastergrainFrame = Group1_UnitType.Questions.Item("Mastergrain Frame")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_UnitType_MastergrainFrame Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", oTmpQGroup, Q2_UnitType_MastergrainFrame)

      End If


      If Q2_UnitType_MastergrainFrame IsNot Nothing Then QV2_UnitType_MastergrainFrameAnswer = Q2_UnitType_MastergrainFrame.CurrentAnswerBackendName

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Holds one flag pair for a window; the constructor only stores the window and runs no
  ''' lookups.
  ''' </summary>
  Private Class WindowInfo_WNAIV977

    Public oWindow As AWindow  'the window for which the info applies

    ''' <summary>
    ''' Starts True while CF_AcI674Cas starts at False. Nothing in this class changes either
    ''' field, so both keep these initial values until set from outside.
    ''' </summary>
    Public CFNotSet_AcI674Cas As Boolean = True
    Public CF_AcI674Cas As Boolean
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

    End Sub

  End Class

  ''' <summary>
  ''' Holds two flag pairs for a window; the constructor only stores the window and runs no
  ''' lookups.
  ''' </summary>
  Private Class WindowInfo_WNAIV43

    Public oWindow As AWindow  'the window for which the info applies

    ''' <summary>
    ''' Each CFNotSet flag is followed by its CF field; the two pairs start the same way and
    ''' nothing here links one pair to the other.
    ''' </summary>
    Public CFNotSet_AcI532Cwsa As Boolean = True
    Public CF_AcI532Cwsa As Boolean

    Public CFNotSet_AcI532Csaw As Boolean = True
    Public CF_AcI532Csaw As Boolean
    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

    End Sub

  End Class


  ''' <summary>
  ''' Reads the Hardware "Multi-Point Handle Model" answer of one window, window first and product
  ''' definition second.
  ''' </summary>
  Private Class WindowInfo_WNAIV1003

    Public oWindow As AWindow  'the window for which the info applies
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitQuestions1()

    End Sub
    'Start - Questions
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_MultiPointHandleModel As Question
    Public QV2_Hardware_MultiPointHandleModelAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
      If Group1_Hardware IsNot Nothing Then
        Q2_Hardware_MultiPointHandleModel = Group1_Hardware.Questions.Item("Multi-Point Handle Model")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_Hardware_MultiPointHandleModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Model", oTmpQGroup, Q2_Hardware_MultiPointHandleModel)

      End If


      If Q2_Hardware_MultiPointHandleModel IsNot Nothing Then QV2_Hardware_MultiPointHandleModelAnswer = Q2_Hardware_MultiPointHandleModel.CurrentAnswerBackendName

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Reads the Hardware "Hardware Type" answer of one window, window first and product definition
  ''' second.
  ''' </summary>
  Private Class WindowInfo_WNAIV618

    Public oWindow As AWindow  'the window for which the info applies
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitQuestions1()

    End Sub
    'Start - Questions
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_HardwareType As Question
    Public QV2_Hardware_HardwareTypeAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
      If Group1_Hardware IsNot Nothing Then
        Q2_Hardware_HardwareType = Group1_Hardware.Questions.Item("Hardware Type")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oTmpQGroup, Q2_Hardware_HardwareType)

      End If


      If Q2_Hardware_HardwareType IsNot Nothing Then QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Reads the Hardware "Hardware Type" and "Pull Bar Style" answers; each is resolved on its
  ''' own.
  ''' </summary>
  Private Class WindowInfo_WNAIV699

    Public oWindow As AWindow  'the window for which the info applies
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitQuestions1()

    End Sub
    'Start - Questions
    Public Group1_Hardware As QuestionGroup
    Public Q2_Hardware_HardwareType As Question
    Public QV2_Hardware_HardwareTypeAnswer As String
    Public Q3_Hardware_PullBarStyle As Question
    Public QV3_Hardware_PullBarStyleAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
      If Group1_Hardware IsNot Nothing Then
        Q2_Hardware_HardwareType = Group1_Hardware.Questions.Item("Hardware Type")
        Q3_Hardware_PullBarStyle = Group1_Hardware.Questions.Item("Pull Bar Style")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oTmpQGroup, Q2_Hardware_HardwareType)
        If Q3_Hardware_PullBarStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Style", oTmpQGroup, Q3_Hardware_PullBarStyle)

      End If


      If Q2_Hardware_HardwareType IsNot Nothing Then QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
      If Q3_Hardware_PullBarStyle IsNot Nothing Then QV3_Hardware_PullBarStyleAnswer = Q3_Hardware_PullBarStyle.CurrentAnswerBackendName

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Collects series id, product type, the operating panel answer and the frame width and height
  ''' of one window. Questions fall back to ParentWindow, dimensions do not.
  ''' </summary>
  Private Class WindowInfo_WNAIV1001

    Public oWindow As AWindow  'the window for which the info applies

    Public iSeriesID As Integer  'the series id of the Window
    Public iPType As ProductTypes = Nothing  'the product type of the Window

    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      ' InitOtherFields, InitQuestions1 and InitDimensions each read only oWindow and set only
      ' their own fields, so their order can change without effect.
      InitOtherFields()

      InitQuestions1()
      InitDimensions()

    End Sub

    <JitInPKCaching()>
    Private Sub InitOtherFields()
      'verify that the window exists
      If oWindow Is Nothing Then
        Exit Sub
      End If

      'initialize the window information
      iSeriesID = oWindow.SeriesID
      ' With a Nothing window this and iSeriesID keep their defaults: 0 for the series id and
      ' the default value of ProductTypes.
      iPType = oWindow.ProductType
    End Sub

    'Start - Questions
    Public Group3_UnitType As QuestionGroup
    Public Q4_UnitType_OperatingPanelExteriorView As Question
    Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
      If Group3_UnitType IsNot Nothing Then
        ' The group and question names must match the names in the product data, parentheses
        ' included, or the lookup falls through to ParentWindow.
        Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        ' Same text as the lookup on the window; change both together.
        If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oTmpQGroup, Q4_UnitType_OperatingPanelExteriorView)

      End If


      If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName

    End Sub
    'End - Questions

    'Start - Dimensions
    Public D1_FrameWidthFree As Dimension
    ''' <summary>
    ''' -1 marks a dimension that was not found; a found one overwrites it with its Value.
    ''' Example: Frame Width found at 36 gives DV1_FrameWidthValue = 36, while a window without it
    ''' keeps -1, so test for -1 rather than 0.
    ''' </summary>
    Public DV1_FrameWidthValue As Single = -1

    Public D2_FrameHeightFree As Dimension
    ''' <summary>
    ''' The height is looked up apart from the width, so one can hold a value while the other is
    ''' still -1.
    ''' </summary>
    Public DV2_FrameHeightValue As Single = -1

    <JitInPKCaching()>
    Private Sub InitDimensions()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      ' Dimensions are looked up on the window only. Unlike the questions there is no
      ' ParentWindow fallback, so a dimension absent from the window keeps the -1 default.
      oWindow.FindDimension("Frame Width", D1_FrameWidthFree)

      If D1_FrameWidthFree IsNot Nothing Then DV1_FrameWidthValue = D1_FrameWidthFree.Value

      oWindow.FindDimension("Frame Height", D2_FrameHeightFree)

      If D2_FrameHeightFree IsNot Nothing Then DV2_FrameHeightValue = D2_FrameHeightFree.Value

    End Sub
    'End - Dimensions

  End Class

  ''' <summary>
  ''' Collects series id, the Unit Type branding and liquidation answers and the Parts "Part
  ''' Number" string of one window.
  ''' </summary>
  Private Class WindowInfo_WNAIV988

    Public oWindow As AWindow  'the window for which the info applies

    Public iSeriesID As Integer  'the series id of the Window
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      ' InitOtherFields here sets iSeriesID only; this class records no product type.
      InitOtherFields()

      InitQuestions1()
      InitQuestions2()

    End Sub

    <JitInPKCaching()>
    Private Sub InitOtherFields()
      'verify that the window exists
      If oWindow Is Nothing Then
        Exit Sub
      End If

      'initialize the window information
      iSeriesID = oWindow.SeriesID
    End Sub

    'Start - Questions
    Public Group1_UnitType As QuestionGroup
    Public Q2_UnitType_ProductBranding As Question
    Public QV2_UnitType_ProductBrandingAnswer As String
    Public Q3_UnitType_Liquidation As Question
    Public QV3_UnitType_LiquidationAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
      If Group1_UnitType IsNot Nothing Then
        Q2_UnitType_ProductBranding = Group1_UnitType.Questions.Item("Product Branding")
        Q3_UnitType_Liquidation = Group1_UnitType.Questions.Item("Liquidation")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oTmpQGroup, Q2_UnitType_ProductBranding)
        If Q3_UnitType_Liquidation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Liquidation", oTmpQGroup, Q3_UnitType_Liquidation)

      End If


      If Q2_UnitType_ProductBranding IsNot Nothing Then QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
      If Q3_UnitType_Liquidation IsNot Nothing Then QV3_UnitType_LiquidationAnswer = Q3_UnitType_Liquidation.CurrentAnswerBackendName

    End Sub
    'End - Questions

    'Start - Questions
    Public Group4_Parts As QuestionGroup
    Public Q5_Parts_PartNumberFreeText As Question
    Public QV5_Parts_PartNumberStringValue As String

    <JitInPKCaching()>
    Private Sub InitQuestions2()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group4_Parts = oWindow.QuestionGroups.Item("Parts")
      If Group4_Parts IsNot Nothing Then
        Q5_Parts_PartNumberFreeText = Group4_Parts.Questions.Item("Part Number")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q5_Parts_PartNumberFreeText Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Number", oTmpQGroup, Q5_Parts_PartNumberFreeText)

      End If


      ' Part Number is read with CurrentStringValue, not CurrentAnswerBackendName, so this field
      ' holds the question's string value rather than an answer's backend name as the other QV
      ' fields do.
      If Q5_Parts_PartNumberFreeText IsNot Nothing Then QV5_Parts_PartNumberStringValue = Q5_Parts_PartNumberFreeText.CurrentStringValue

    End Sub
    'End - Questions

  End Class


  ''' <summary>
  ''' Collects series id, product type and the Parts "Part Number" string of one window.
  ''' </summary>
  Private Class WindowInfo_WNAIV987

    Public oWindow As AWindow  'the window for which the info applies

    Public iSeriesID As Integer  'the series id of the Window
    Public iPType As ProductTypes = Nothing  'the product type of the Window
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitOtherFields()

      InitQuestions1()

    End Sub

    <JitInPKCaching()>
    Private Sub InitOtherFields()
      'verify that the window exists
      If oWindow Is Nothing Then
        Exit Sub
      End If

      'initialize the window information
      iSeriesID = oWindow.SeriesID
      iPType = oWindow.ProductType
    End Sub

    'Start - Questions
    Public Group1_Parts As QuestionGroup
    Public Q2_Parts_PartNumberFreeText As Question
    Public QV2_Parts_PartNumberStringValue As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_Parts = oWindow.QuestionGroups.Item("Parts")
      If Group1_Parts IsNot Nothing Then
        Q2_Parts_PartNumberFreeText = Group1_Parts.Questions.Item("Part Number")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_Parts_PartNumberFreeText Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Number", oTmpQGroup, Q2_Parts_PartNumberFreeText)

      End If


      ' Read as a string value, like the other Part Number fields, not as a backend name.
      If Q2_Parts_PartNumberFreeText IsNot Nothing Then QV2_Parts_PartNumberStringValue = Q2_Parts_PartNumberFreeText.CurrentStringValue

    End Sub
    'End - Questions

  End Class

  ''' <summary>
  ''' Collects series id, product type and answers from four groups: Unit Type, Sidelite Panel,
  ''' Door Panel and Parts. Each group is read by its own Init step, and a missing group leaves
  ''' only its own fields Nothing.
  ''' </summary>
  Private Class WindowInfo_WNAIV985

    Public oWindow As AWindow  'the window for which the info applies

    Public iSeriesID As Integer  'the series id of the Window
    Public iPType As ProductTypes = Nothing  'the product type of the Window
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow

      InitOtherFields()

      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
      InitQuestions4()

    End Sub

    <JitInPKCaching()>
    Private Sub InitOtherFields()
      'verify that the window exists
      If oWindow Is Nothing Then
        Exit Sub
      End If

      'initialize the window information
      iSeriesID = oWindow.SeriesID
      iPType = oWindow.ProductType
    End Sub

    'Start - Questions
    Public Group1_UnitType As QuestionGroup
    Public Q2_UnitType_UnitType As Question
    Public QV2_UnitType_UnitTypeAnswer As String
    Public Q3_UnitType_Liquidation As Question
    Public QV3_UnitType_LiquidationAnswer As String
    Public Q4_UnitType_CommodityDoor As Question
    Public QV4_UnitType_CommodityDoorAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
      If Group1_UnitType IsNot Nothing Then
        ' The group and the question are both named "Unit Type"; the group lookup above gets the
        ' group, this one the question inside it.
        Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
        Q3_UnitType_Liquidation = Group1_UnitType.Questions.Item("Liquidation")
        Q4_UnitType_CommodityDoor = Group1_UnitType.Questions.Item("Commodity Door")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        ' Each of the three questions falls back on its own, so their answers can come from
        ' different sources.
        If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oTmpQGroup, Q2_UnitType_UnitType)
        If Q3_UnitType_Liquidation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Liquidation", oTmpQGroup, Q3_UnitType_Liquidation)
        If Q4_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oTmpQGroup, Q4_UnitType_CommodityDoor)

      End If


      ' Each answer is set only when its own question was found; a missing Liquidation question,
      ' for example, leaves only QV3_UnitType_LiquidationAnswer Nothing.
      If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
      If Q3_UnitType_Liquidation IsNot Nothing Then QV3_UnitType_LiquidationAnswer = Q3_UnitType_Liquidation.CurrentAnswerBackendName
      If Q4_UnitType_CommodityDoor IsNot Nothing Then QV4_UnitType_CommodityDoorAnswer = Q4_UnitType_CommodityDoor.CurrentAnswerBackendName

    End Sub
    'End - Questions

    'Start - Questions
    Public Group5_SidelitePanel As QuestionGroup
    Public Q6_SidelitePanel_SideliteGlassFamily As Question
    Public QV6_SidelitePanel_SideliteGlassFamilyAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions2()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group5_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
      If Group5_SidelitePanel IsNot Nothing Then
        Q6_SidelitePanel_SideliteGlassFamily = Group5_SidelitePanel.Questions.Item("Sidelite Glass Family")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", oTmpQGroup, Q6_SidelitePanel_SideliteGlassFamily)

      End If


      If Q6_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV6_SidelitePanel_SideliteGlassFamilyAnswer = Q6_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

    End Sub
    'End - Questions

    'Start - Questions
    Public Group7_DoorPanel As QuestionGroup
    Public Q8_DoorPanel_DoorGlassFamily As Question
    Public QV8_DoorPanel_DoorGlassFamilyAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions3()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group7_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
      If Group7_DoorPanel IsNot Nothing Then
        Q8_DoorPanel_DoorGlassFamily = Group7_DoorPanel.Questions.Item("Door Glass Family")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q8_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oTmpQGroup, Q8_DoorPanel_DoorGlassFamily)

      End If


      If Q8_DoorPanel_DoorGlassFamily IsNot Nothing Then QV8_DoorPanel_DoorGlassFamilyAnswer = Q8_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

    End Sub
    'End - Questions

    'Start - Questions
    Public Group9_Parts As QuestionGroup
    Public Q10_Parts_PartNumberFreeText As Question
    Public QV10_Parts_PartNumberStringValue As String

    <JitInPKCaching()>
    Private Sub InitQuestions4()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group9_Parts = oWindow.QuestionGroups.Item("Parts")
      If Group9_Parts IsNot Nothing Then
        Q10_Parts_PartNumberFreeText = Group9_Parts.Questions.Item("Part Number")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q10_Parts_PartNumberFreeText Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Number", oTmpQGroup, Q10_Parts_PartNumberFreeText)

      End If


      ' Read as a string value, like the other Part Number fields, not as a backend name.
      If Q10_Parts_PartNumberFreeText IsNot Nothing Then QV10_Parts_PartNumberStringValue = Q10_Parts_PartNumberFreeText.CurrentStringValue

    End Sub
    'End - Questions

  End Class


  Partial Private Class WindowInfo_WNAIV986

    Public oWindow As AWindow  'the window for which the info applies

    Public iSeriesID As Integer  'the series id of the Window
    ''' <summary>
    ''' Declared without an initializer, which gives the same default value as the "= Nothing"
    ''' used on the other iPType fields.
    ''' </summary>
    Public iPType As ProductTypes  'the product type of the Window
    'we must insure that we don't use any JITinPKCaching Classes here

    <JitInPKCaching()>
    Private Sub InitOtherFields()
      'verify that the window exists
      If oWindow Is Nothing Then
        Exit Sub
      End If

      'initialize the window information
      iSeriesID = oWindow.SeriesID
      iPType = oWindow.ProductType
    End Sub

    'Start - Questions
    Public Group1_Garden As QuestionGroup
    Public Q2_Garden_DoorModel As Question
    Public QV2_Garden_DoorModelAnswer As String

    <JitInPKCaching()>
    Private Sub InitQuestions1()
      MarkMemory()
      'check for nothing
      If oWindow Is Nothing Then
        Exit Sub
      End If


      Group1_Garden = oWindow.QuestionGroups.Item("Garden")
      If Group1_Garden IsNot Nothing Then
        Q2_Garden_DoorModel = Group1_Garden.Questions.Item("Door Model")
      End If

      'since one or more objects not found in window, check the product definition
      'only do this only if at least one of the search conditions is not Nothing
      If oWindow.ParentWindow IsNot Nothing Then
        Dim oTmpQGroup As QuestionGroup = Nothing
        If Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oTmpQGroup, Q2_Garden_DoorModel)

      End If


      If Q2_Garden_DoorModel IsNot Nothing Then QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName

    End Sub
    'End - Questions

    'Start - Questions
    Public Group3_UnitType As QuestionGroup
    Public Q4_UnitType_UnitType As Question
    Public QV4_UnitType_UnitTypeAnswer As String
    Public Q5_UnitType_Liquidation As Question
    Public QV5_UnitType_LiquidationAnswer As String
    'End - Questions

    'Start - Questions
    Public Group6_Parts As QuestionGroup
    Public Q7_Parts_PartNumberFreeText As Question
    Public QV7_Parts_PartNumberStringValue As String
    'End - Questions

  End Class

End Class
