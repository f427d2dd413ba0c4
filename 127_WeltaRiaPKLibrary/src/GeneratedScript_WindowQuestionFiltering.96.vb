' Binds cached references to a window's questions and dimensions so later code can read them
' without walking the model each time. Each InitQuestions method takes one named question group
' from oWindow and fills that group's question fields from it. It then asks the parent window,
' through FindQuestion, for any field that is still null, and last copies the current answer
' backend name of some questions into matching QV fields. InitDimensions fills dimension fields
' from oWindow alone and copies each one's value or answer. All methods share oWindow and the
' fields of the nested class, and each checks oWindow before doing anything.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math

Imports WeltaRia
Imports WeltaRia.PKModel
Imports WeltaRia.PKInterface
Imports WeltaRia.PKInterface.QuestionFiltering
Imports WeltaRia.PKLibrary.ConsumerInterface
Imports WeltaRia.PKLibrary.GeneratedScripts
Imports WeltaRia.Core.Core
Imports WeltaRia.ClassLibrary.SharedEnums
Imports WeltaRia.ClassLibrary.ConstantsAPP
Imports WeltaRia.ClassLibrary.DataAccessInterface
Imports Database = WeltaRia.DataAccess.Database.Database


Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "GENERATED CODE - DO NOT TOUCH"
    #Region "GeneratedScript_WindowQuestionFiltering nested class WindowInfo_WNF"
    ''' <summary>
    ''' The WindowInfo_WNF contains generated variables and code for working directly with 
    ''' the input model without using the wrapper classes. The use of Option Strict Off
    ''' in the imports statement is critical so that the user is not required to cast the type
    ''' of model object returned by all functions.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Private Class WindowInfo_WNF

#Region "Window Questions and Question Variables"

#Region "InitQuestions"
    ''' <summary>
    ''' Binds the "Screen" group questions, falling back to the parent window per question, then
    ''' snapshots three answers. Several fields share a question name (Screen Option, DMA Screen
    ''' Vintage, Luma Screen Configuration), so each pair goes through the same lookup and ends up
    ''' with the same result. The order matters: the answer snapshot runs after both lookups, so it
    ''' reflects a question found on either this window or its parent.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions9()
            ' With no window there is nothing to look up. The fields are not cleared, so whatever
            ' they held before this call stays in place.
            If IsNull(oWindow) Then Return
            ' A null group skips the whole block below. Every question field then depends on the
            ' parent-window fallback, or keeps its earlier value if there is no parent.
            Group244_Screen = oWindow.QuestionGroups("Screen")
            If Not IsNull(Group244_Screen) Then
                ' Q245 and Q304 are filled from the same "Screen Option" key. Only Q304 feeds an
                ' answer snapshot, but both resolve to the same question.
                Q245_Screen_ScreenOption = Group244_Screen.Questions("Screen Option")
                Q260_Screen_ScreenShippedSeparately = Group244_Screen.Questions("Screen Shipped Separately")
                Q262_Screen_ScreenHandleRequired = Group244_Screen.Questions("Screen Handle Required")
                Q263_Screen_ScreenHandleHeight = Group244_Screen.Questions("Screen Handle Height")
                Q294_Screen_DMAScreenVintage = Group244_Screen.Questions("DMA Screen Vintage")
                Q295_Screen_DMAScreenVintage = Group244_Screen.Questions("DMA Screen Vintage")
                Q303_Screen_ScreenInstallation = Group244_Screen.Questions("Screen Installation")
                Q304_Screen_ScreenOption = Group244_Screen.Questions("Screen Option")
                Q305_Screen_ScreenSide = Group244_Screen.Questions("Screen Side")
                Q306_Screen_LumaScreenConfiguration = Group244_Screen.Questions("Luma Screen Configuration")
                ' The key "Slider Screen Color " includes a trailing space, and the fallback
                ' lookup below uses the identical string. A change to one without the other would
                ' make the two lookups disagree.
                Q307_Screen_SliderScreenColor = Group244_Screen.Questions("Slider Screen Color ")
                Q308_Screen_LumaScreenConfiguration = Group244_Screen.Questions("Luma Screen Configuration")
                Q309_Screen_ScreenHandleModel = Group244_Screen.Questions("Screen Handle Model")
                Q310_Screen_ScreenMesh = Group244_Screen.Questions("Screen Mesh")
                Q311_Screen_ScreenCenterMullion = Group244_Screen.Questions("Screen Center Mullion")
                Q353_Screen_LumaPanelSetup = Group244_Screen.Questions("Luma Panel Setup")
                Q357_Screen_2Plus2PanelSetup = Group244_Screen.Questions("2Plus2 Panel Setup")
            End If
            ' The fallback runs only for a window that has a parent. It fills only fields still
            ' null, so a question on this window always wins over the parent's one with the same
            ' name.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                ' The field itself is passed as the last argument so the call can fill it. When
                ' the parent has no such question either, the field stays null and the IsNull
                ' checks further down skip it.
                If IsNull(Q245_Screen_ScreenOption) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", tempGroup, Q245_Screen_ScreenOption)
                If IsNull(Q260_Screen_ScreenShippedSeparately) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Shipped Separately", tempGroup, Q260_Screen_ScreenShippedSeparately)
                If IsNull(Q262_Screen_ScreenHandleRequired) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Required", tempGroup, Q262_Screen_ScreenHandleRequired)
                If IsNull(Q263_Screen_ScreenHandleHeight) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Height", tempGroup, Q263_Screen_ScreenHandleHeight)
                If IsNull(Q294_Screen_DMAScreenVintage) Then oWindow.ParentWindow.FindQuestion("Screen", "DMA Screen Vintage", tempGroup, Q294_Screen_DMAScreenVintage)
                If IsNull(Q295_Screen_DMAScreenVintage) Then oWindow.ParentWindow.FindQuestion("Screen", "DMA Screen Vintage", tempGroup, Q295_Screen_DMAScreenVintage)
                If IsNull(Q303_Screen_ScreenInstallation) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Installation", tempGroup, Q303_Screen_ScreenInstallation)
                If IsNull(Q304_Screen_ScreenOption) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", tempGroup, Q304_Screen_ScreenOption)
                If IsNull(Q305_Screen_ScreenSide) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", tempGroup, Q305_Screen_ScreenSide)
                If IsNull(Q306_Screen_LumaScreenConfiguration) Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", tempGroup, Q306_Screen_LumaScreenConfiguration)
                If IsNull(Q307_Screen_SliderScreenColor) Then oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", tempGroup, Q307_Screen_SliderScreenColor)
                If IsNull(Q308_Screen_LumaScreenConfiguration) Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", tempGroup, Q308_Screen_LumaScreenConfiguration)
                If IsNull(Q309_Screen_ScreenHandleModel) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", tempGroup, Q309_Screen_ScreenHandleModel)
                If IsNull(Q310_Screen_ScreenMesh) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Mesh", tempGroup, Q310_Screen_ScreenMesh)
                If IsNull(Q311_Screen_ScreenCenterMullion) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Center Mullion", tempGroup, Q311_Screen_ScreenCenterMullion)
                If IsNull(Q353_Screen_LumaPanelSetup) Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", tempGroup, Q353_Screen_LumaPanelSetup)
                If IsNull(Q357_Screen_2Plus2PanelSetup) Then oWindow.ParentWindow.FindQuestion("Screen", "2Plus2 Panel Setup", tempGroup, Q357_Screen_2Plus2PanelSetup)
            End If
            ' Only the second field of each duplicate pair (Q295, Q304, Q308) has its answer
            ' copied. If the question was not found, the QV field is not reset and keeps any
            ' earlier answer.
            If Not IsNull(Q295_Screen_DMAScreenVintage) Then QV295_Screen_DMAScreenVintageAnswer = Q295_Screen_DMAScreenVintage.CurrentAnswerBackendName
            If Not IsNull(Q304_Screen_ScreenOption) Then QV304_Screen_ScreenOptionAnswer = Q304_Screen_ScreenOption.CurrentAnswerBackendName
            If Not IsNull(Q308_Screen_LumaScreenConfiguration) Then QV308_Screen_LumaScreenConfigurationAnswer = Q308_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
        End Sub
    ''' <summary>
    ''' Same pattern for the "Garden" group, which here supplies one question. That question is
    ''' looked up locally, then on the parent, then its answer is snapshotted.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions10()
            ' Returns early without a window, leaving Q258 and its answer field untouched.
            If IsNull(oWindow) Then Return
            Group257_Garden = oWindow.QuestionGroups("Garden")
            If Not IsNull(Group257_Garden) Then
                Q258_Garden_DoorModel = Group257_Garden.Questions("Door Model")
            End If
            ' A missing "Garden" group on this window is covered here, because Q258 is still null
            ' and so gets the parent lookup.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                If IsNull(Q258_Garden_DoorModel) Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", tempGroup, Q258_Garden_DoorModel)
            End If
            ' The snapshot stores the backend name of the current answer rather than the question
            ' object. Later readers see the answer as it was when this method ran, not any change
            ' made afterwards.
            If Not IsNull(Q258_Garden_DoorModel) Then QV258_Garden_DoorModelAnswer = Q258_Garden_DoorModel.CurrentAnswerBackendName
        End Sub
    ''' <summary>
    ''' Binds the ten "Required Panels" questions: left, right, center, center left and center
    ''' right, each for an exterior and an interior row. No answer is snapshotted, so code needing
    ''' these answers must read them from the question fields.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions11()
            ' Same early exit as the other init methods, with no field reset.
            If IsNull(oWindow) Then Return
            Group266_RequiredPanels = oWindow.QuestionGroups("Required Panels")
            ' Each key includes its row in parentheses. For example, "Left Panel (Exterior Row)"
            ' and "Left Panel (Interior Row)" are separate questions bound to Q267 and Q272.
            If Not IsNull(Group266_RequiredPanels) Then
                Q267_RequiredPanels_LeftPanelExteriorRow = Group266_RequiredPanels.Questions("Left Panel (Exterior Row)")
                Q268_RequiredPanels_RightPanelExteriorRow = Group266_RequiredPanels.Questions("Right Panel (Exterior Row)")
                Q269_RequiredPanels_CenterPanelExteriorRow = Group266_RequiredPanels.Questions("Center Panel (Exterior Row)")
                Q270_RequiredPanels_CenterLeftPanelExteriorRow = Group266_RequiredPanels.Questions("Center Left Panel (Exterior Row)")
                Q271_RequiredPanels_CenterRightPanelExteriorRow = Group266_RequiredPanels.Questions("Center Right Panel (Exterior Row)")
                Q272_RequiredPanels_LeftPanelInteriorRow = Group266_RequiredPanels.Questions("Left Panel (Interior Row)")
                Q273_RequiredPanels_RightPanelInteriorRow = Group266_RequiredPanels.Questions("Right Panel (Interior Row)")
                Q274_RequiredPanels_CenterPanelInteriorRow = Group266_RequiredPanels.Questions("Center Panel (Interior Row)")
                Q275_RequiredPanels_CenterLeftPanelInteriorRow = Group266_RequiredPanels.Questions("Center Left Panel (Interior Row)")
                Q276_RequiredPanels_CenterRightPanelInteriorRow = Group266_RequiredPanels.Questions("Center Right Panel (Interior Row)")
            End If
            ' Parent lookups use the same group and question names as the local lookups, so a
            ' question is matched by exactly the same text on either window.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                If IsNull(Q267_RequiredPanels_LeftPanelExteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Left Panel (Exterior Row)", tempGroup, Q267_RequiredPanels_LeftPanelExteriorRow)
                If IsNull(Q268_RequiredPanels_RightPanelExteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Right Panel (Exterior Row)", tempGroup, Q268_RequiredPanels_RightPanelExteriorRow)
                If IsNull(Q269_RequiredPanels_CenterPanelExteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Panel (Exterior Row)", tempGroup, Q269_RequiredPanels_CenterPanelExteriorRow)
                If IsNull(Q270_RequiredPanels_CenterLeftPanelExteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Left Panel (Exterior Row)", tempGroup, Q270_RequiredPanels_CenterLeftPanelExteriorRow)
                If IsNull(Q271_RequiredPanels_CenterRightPanelExteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Right Panel (Exterior Row)", tempGroup, Q271_RequiredPanels_CenterRightPanelExteriorRow)
                If IsNull(Q272_RequiredPanels_LeftPanelInteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Left Panel (Interior Row)", tempGroup, Q272_RequiredPanels_LeftPanelInteriorRow)
                If IsNull(Q273_RequiredPanels_RightPanelInteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Right Panel (Interior Row)", tempGroup, Q273_RequiredPanels_RightPanelInteriorRow)
                If IsNull(Q274_RequiredPanels_CenterPanelInteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Panel (Interior Row)", tempGroup, Q274_RequiredPanels_CenterPanelInteriorRow)
                If IsNull(Q275_RequiredPanels_CenterLeftPanelInteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Left Panel (Interior Row)", tempGroup, Q275_RequiredPanels_CenterLeftPanelInteriorRow)
                If IsNull(Q276_RequiredPanels_CenterRightPanelInteriorRow) Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Right Panel (Interior Row)", tempGroup, Q276_RequiredPanels_CenterRightPanelInteriorRow)
            End If
        End Sub
    ''' <summary>
    ''' Binds the "Base Color" group, whose "Base Color" question has the same name as the group.
    ''' Three pairs of fields share a key (Q319/Q340, Q322/Q327, Q323/Q335), and the answer snapshot
    ''' reads from the later field of each pair.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions12()
            ' Without a window, the six question fields and three answer fields keep their current
            ' contents.
            If IsNull(oWindow) Then Return
            Group318_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not IsNull(Group318_BaseColor) Then
                ' The group and the question are both named "Base Color", so the lookup is the
                ' question "Base Color" inside the group "Base Color".
                Q319_BaseColor_BaseColor = Group318_BaseColor.Questions("Base Color")
                Q322_BaseColor_ExteriorAluminumBaseColor = Group318_BaseColor.Questions("Exterior Aluminum Base Color")
                Q323_BaseColor_InteriorAluminumBaseColor = Group318_BaseColor.Questions("Interior Aluminum Base Color")
                Q327_BaseColor_ExteriorAluminumBaseColor = Group318_BaseColor.Questions("Exterior Aluminum Base Color")
                Q335_BaseColor_InteriorAluminumBaseColor = Group318_BaseColor.Questions("Interior Aluminum Base Color")
                Q340_BaseColor_BaseColor = Group318_BaseColor.Questions("Base Color")
            End If
            ' A duplicate field that is still null after the local step gets its own parent
            ' lookup. Both fields of a pair therefore go through the same resolution path.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                If IsNull(Q319_BaseColor_BaseColor) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tempGroup, Q319_BaseColor_BaseColor)
                If IsNull(Q322_BaseColor_ExteriorAluminumBaseColor) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tempGroup, Q322_BaseColor_ExteriorAluminumBaseColor)
                If IsNull(Q323_BaseColor_InteriorAluminumBaseColor) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tempGroup, Q323_BaseColor_InteriorAluminumBaseColor)
                If IsNull(Q327_BaseColor_ExteriorAluminumBaseColor) Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tempGroup, Q327_BaseColor_ExteriorAluminumBaseColor)
                If IsNull(Q335_BaseColor_InteriorAluminumBaseColor) Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tempGroup, Q335_BaseColor_InteriorAluminumBaseColor)
                If IsNull(Q340_BaseColor_BaseColor) Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tempGroup, Q340_BaseColor_BaseColor)
            End If
            ' The exterior, interior and plain base color answers are copied only when the
            ' question was found. A null question leaves the matching QV field unchanged.
            If Not IsNull(Q327_BaseColor_ExteriorAluminumBaseColor) Then QV327_BaseColor_ExteriorAluminumBaseColorAnswer = Q327_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Not IsNull(Q335_BaseColor_InteriorAluminumBaseColor) Then QV335_BaseColor_InteriorAluminumBaseColorAnswer = Q335_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            If Not IsNull(Q340_BaseColor_BaseColor) Then QV340_BaseColor_BaseColorAnswer = Q340_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub
    ''' <summary>
    ''' Binds five "Client Data" questions. Their names are written without spaces ("ClientGroup",
    ''' "ClientID" and so on), although the group name has one. No answers are snapshotted.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions13()
            ' Early exit when there is no window.
            If IsNull(oWindow) Then Return
            Group435_ClientData = oWindow.QuestionGroups("Client Data")
            If Not IsNull(Group435_ClientData) Then
                Q436_ClientData_ClientGroup = Group435_ClientData.Questions("ClientGroup")
                Q437_ClientData_ClientID = Group435_ClientData.Questions("ClientID")
                Q438_ClientData_ClientLastUpdate = Group435_ClientData.Questions("ClientLastUpdate")
                Q441_ClientData_ClientTransportBucket = Group435_ClientData.Questions("ClientTransportBucket")
                Q442_ClientData_ClientShipRegion = Group435_ClientData.Questions("ClientShipRegion")
            End If
            ' Client questions absent from this window are taken from the parent, so a child
            ' window can expose the parent's client data through the same fields.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                If IsNull(Q436_ClientData_ClientGroup) Then oWindow.ParentWindow.FindQuestion("Client Data", "ClientGroup", tempGroup, Q436_ClientData_ClientGroup)
                If IsNull(Q437_ClientData_ClientID) Then oWindow.ParentWindow.FindQuestion("Client Data", "ClientID", tempGroup, Q437_ClientData_ClientID)
                If IsNull(Q438_ClientData_ClientLastUpdate) Then oWindow.ParentWindow.FindQuestion("Client Data", "ClientLastUpdate", tempGroup, Q438_ClientData_ClientLastUpdate)
                If IsNull(Q441_ClientData_ClientTransportBucket) Then oWindow.ParentWindow.FindQuestion("Client Data", "ClientTransportBucket", tempGroup, Q441_ClientData_ClientTransportBucket)
                If IsNull(Q442_ClientData_ClientShipRegion) Then oWindow.ParentWindow.FindQuestion("Client Data", "ClientShipRegion", tempGroup, Q442_ClientData_ClientShipRegion)
            End If
        End Sub
    ''' <summary>
    ''' Binds the single "Caulk Mouldings" question of the "Quality Control Options" group. The
    ''' local lookup runs first, then the parent fallback.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions14()
            ' Early exit when there is no window, as in the other init methods.
            If IsNull(oWindow) Then Return
            Group443_QualityControlOptions = oWindow.QuestionGroups("Quality Control Options")
            If Not IsNull(Group443_QualityControlOptions) Then
                Q445_QualityControlOptions_CaulkMouldings = Group443_QualityControlOptions.Questions("Caulk Mouldings")
            End If
            ' The fallback runs only when the local group or question was not found and a parent
            ' exists.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                If IsNull(Q445_QualityControlOptions_CaulkMouldings) Then oWindow.ParentWindow.FindQuestion("Quality Control Options", "Caulk Mouldings", tempGroup, Q445_QualityControlOptions_CaulkMouldings)
            End If
        End Sub
    ''' <summary>
    ''' Binds the "Discounting" group. Most discounts come as a ($) and a (%) question, bound to two
    ''' fields with the same stem that differ only in number: for example, Q448 gets "Booking ($)"
    ''' and Q449 gets "Booking (%)". The last four keys have a (%) variant only, and "Other discount
    ''' Name" has neither marker. No answers are snapshotted.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions15()
            ' Early exit when there is no window.
            If IsNull(oWindow) Then Return
            Group447_Discounting = oWindow.QuestionGroups("Discounting")
            If Not IsNull(Group447_Discounting) Then
                ' The "($)" or "(%)" suffix is part of the key. Dropping it would match neither
                ' question.
                Q448_Discounting_Booking = Group447_Discounting.Questions("Booking ($)")
                Q449_Discounting_Booking = Group447_Discounting.Questions("Booking (%)")
                Q450_Discounting_Flyer = Group447_Discounting.Questions("Flyer ($)")
                Q451_Discounting_Flyer = Group447_Discounting.Questions("Flyer (%)")
                Q452_Discounting_LowE = Group447_Discounting.Questions("LowE ($)")
                Q453_Discounting_LowE = Group447_Discounting.Questions("LowE (%)")
                Q454_Discounting_Other = Group447_Discounting.Questions("Other ($)")
                Q455_Discounting_Other = Group447_Discounting.Questions("Other (%)")
                Q456_Discounting_OtherdiscountName = Group447_Discounting.Questions("Other discount Name")
                Q457_Discounting_Projects = Group447_Discounting.Questions("Projects ($)")
                Q458_Discounting_Projects = Group447_Discounting.Questions("Projects (%)")
                Q459_Discounting_PromotionalDiscount = Group447_Discounting.Questions("Promotional Discount ($)")
                Q460_Discounting_PromotionalDiscount = Group447_Discounting.Questions("Promotional Discount (%)")
                Q461_Discounting_Showroom = Group447_Discounting.Questions("Showroom ($)")
                Q462_Discounting_Showroom = Group447_Discounting.Questions("Showroom (%)")
                Q463_Discounting_VolumeRebate = Group447_Discounting.Questions("Volume Rebate (%)")
                Q464_Discounting_RonaAdditionalDiscount = Group447_Discounting.Questions("Rona Additional Discount (%)")
                Q465_Discounting_PickupDiscount = Group447_Discounting.Questions("Pickup Discount (%)")
                Q466_Discounting_Generaldiscount = Group447_Discounting.Questions("General discount (%)")
            End If
            ' Each of the nineteen discount fields is checked on its own, so a window can hold
            ' some discount questions locally and take the rest from its parent.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                If IsNull(Q448_Discounting_Booking) Then oWindow.ParentWindow.FindQuestion("Discounting", "Booking ($)", tempGroup, Q448_Discounting_Booking)
                If IsNull(Q449_Discounting_Booking) Then oWindow.ParentWindow.FindQuestion("Discounting", "Booking (%)", tempGroup, Q449_Discounting_Booking)
                If IsNull(Q450_Discounting_Flyer) Then oWindow.ParentWindow.FindQuestion("Discounting", "Flyer ($)", tempGroup, Q450_Discounting_Flyer)
                If IsNull(Q451_Discounting_Flyer) Then oWindow.ParentWindow.FindQuestion("Discounting", "Flyer (%)", tempGroup, Q451_Discounting_Flyer)
                If IsNull(Q452_Discounting_LowE) Then oWindow.ParentWindow.FindQuestion("Discounting", "LowE ($)", tempGroup, Q452_Discounting_LowE)
                If IsNull(Q453_Discounting_LowE) Then oWindow.ParentWindow.FindQuestion("Discounting", "LowE (%)", tempGroup, Q453_Discounting_LowE)
                If IsNull(Q454_Discounting_Other) Then oWindow.ParentWindow.FindQuestion("Discounting", "Other ($)", tempGroup, Q454_Discounting_Other)
                If IsNull(Q455_Discounting_Other) Then oWindow.ParentWindow.FindQuestion("Discounting", "Other (%)", tempGroup, Q455_Discounting_Other)
                If IsNull(Q456_Discounting_OtherdiscountName) Then oWindow.ParentWindow.FindQuestion("Discounting", "Other discount Name", tempGroup, Q456_Discounting_OtherdiscountName)
                If IsNull(Q457_Discounting_Projects) Then oWindow.ParentWindow.FindQuestion("Discounting", "Projects ($)", tempGroup, Q457_Discounting_Projects)
                If IsNull(Q458_Discounting_Projects) Then oWindow.ParentWindow.FindQuestion("Discounting", "Projects (%)", tempGroup, Q458_Discounting_Projects)
                If IsNull(Q459_Discounting_PromotionalDiscount) Then oWindow.ParentWindow.FindQuestion("Discounting", "Promotional Discount ($)", tempGroup, Q459_Discounting_PromotionalDiscount)
                If IsNull(Q460_Discounting_PromotionalDiscount) Then oWindow.ParentWindow.FindQuestion("Discounting", "Promotional Discount (%)", tempGroup, Q460_Discounting_PromotionalDiscount)
                If IsNull(Q461_Discounting_Showroom) Then oWindow.ParentWindow.FindQuestion("Discounting", "Showroom ($)", tempGroup, Q461_Discounting_Showroom)
                If IsNull(Q462_Discounting_Showroom) Then oWindow.ParentWindow.FindQuestion("Discounting", "Showroom (%)", tempGroup, Q462_Discounting_Showroom)
                If IsNull(Q463_Discounting_VolumeRebate) Then oWindow.ParentWindow.FindQuestion("Discounting", "Volume Rebate (%)", tempGroup, Q463_Discounting_VolumeRebate)
                If IsNull(Q464_Discounting_RonaAdditionalDiscount) Then oWindow.ParentWindow.FindQuestion("Discounting", "Rona Additional Discount (%)", tempGroup, Q464_Discounting_RonaAdditionalDiscount)
                If IsNull(Q465_Discounting_PickupDiscount) Then oWindow.ParentWindow.FindQuestion("Discounting", "Pickup Discount (%)", tempGroup, Q465_Discounting_PickupDiscount)
                If IsNull(Q466_Discounting_Generaldiscount) Then oWindow.ParentWindow.FindQuestion("Discounting", "General discount (%)", tempGroup, Q466_Discounting_Generaldiscount)
            End If
        End Sub
    ''' <summary>
    ''' Binds four "BOM Costing" questions (additional labour, paint, parts and service values). The
    ''' local lookup runs first, then the parent fallback, with no answer snapshot.
    ''' </summary>
    <JitInPKCachingAttribute()> _
        Private Sub InitQuestions16()
            ' Early exit when there is no window.
            If IsNull(oWindow) Then Return
            Group467_BOMCosting = oWindow.QuestionGroups("BOM Costing")
            If Not IsNull(Group467_BOMCosting) Then
                Q468_BOMCosting_BOMAdditionalLabourValue = Group467_BOMCosting.Questions("BOM Additional Labour Value")
                Q469_BOMCosting_BOMAdditionalPaintValue = Group467_BOMCosting.Questions("BOM Additional Paint Value")
                Q470_BOMCosting_BOMAdditionalPartsValue = Group467_BOMCosting.Questions("BOM Additional Parts Value")
                Q471_BOMCosting_BOMAdditionalServiceValue = Group467_BOMCosting.Questions("BOM Additional Service Value")
            End If
            ' The parent is consulted only for fields the local group did not supply.
            If Not IsNull(oWindow.ParentWindow) Then
                ' Get the parent window Questions, find method verifies that group name exists
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                If IsNull(Q468_BOMCosting_BOMAdditionalLabourValue) Then oWindow.ParentWindow.FindQuestion("BOM Costing", "BOM Additional Labour Value", tempGroup, Q468_BOMCosting_BOMAdditionalLabourValue)
                If IsNull(Q469_BOMCosting_BOMAdditionalPaintValue) Then oWindow.ParentWindow.FindQuestion("BOM Costing", "BOM Additional Paint Value", tempGroup, Q469_BOMCosting_BOMAdditionalPaintValue)
                If IsNull(Q470_BOMCosting_BOMAdditionalPartsValue) Then oWindow.ParentWindow.FindQuestion("BOM Costing", "BOM Additional Parts Value", tempGroup, Q470_BOMCosting_BOMAdditionalPartsValue)
                If IsNull(Q471_BOMCosting_BOMAdditionalServiceValue) Then oWindow.ParentWindow.FindQuestion("BOM Costing", "BOM Additional Service Value", tempGroup, Q471_BOMCosting_BOMAdditionalServiceValue)
            End If
        End Sub
#End Region

#Region "InitDimensions"
        ''' <summary>
        ''' Binds dimensions by name on oWindow only. Unlike the question methods, there is no
        ''' parent fallback, and each FindDimension call runs without first checking whether its
        ''' field is already set. "Call Width" and "Call Height" are each looked up twice. For "Call
        ''' Width", D43 has its Value read into DV43, while D44 has its CurrentAnswerBackendName
        ''' read into DV44.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            ' Without a window, the dimension fields and their copied values are left as they
            ' were.
            If IsNull(oWindow) Then Return
            ' The field is passed in for FindDimension to fill. The IsNull check that follows
            ' guards the value read when no dimension of that name was found, and in that case
            ' DV16 keeps its earlier value.
            oWindow.FindDimension("Frame Height", D16_FrameHeightFree)
            If Not IsNull(D16_FrameHeightFree) Then DV16_FrameHeightValue = D16_FrameHeightFree.Value
            oWindow.FindDimension("Call Width", D43_CallWidthFree)
            If Not IsNull(D43_CallWidthFree) Then DV43_CallWidthValue = D43_CallWidthFree.Value
            ' This is the same "Call Width" name as the line above, but the result is read as an
            ' answer backend name instead of a value. Both DV43 and DV44 therefore come from the
            ' same named dimension.
            oWindow.FindDimension("Call Width", D44_CallWidth)
            If Not IsNull(D44_CallWidth) Then DV44_CallWidthAnswer = D44_CallWidth.CurrentAnswerBackendName
            oWindow.FindDimension("Call Height", D45_CallHeightFree)
            If Not IsNull(D45_CallHeightFree) Then DV45_CallHeightValue = D45_CallHeightFree.Value
            ' Mirrors the "Call Width" pair: D45 supplies a value and D46 supplies an answer
            ' backend name for "Call Height".
            oWindow.FindDimension("Call Height", D46_CallHeight)
            If Not IsNull(D46_CallHeight) Then DV46_CallHeightAnswer = D46_CallHeight.CurrentAnswerBackendName
            oWindow.FindDimension("Sidelite Call Width", D48_SideliteCallWidthFree)
            If Not IsNull(D48_SideliteCallWidthFree) Then DV48_SideliteCallWidthValue = D48_SideliteCallWidthFree.Value
            oWindow.FindDimension("Panel Height", D62_PanelHeightFree)
            If Not IsNull(D62_PanelHeightFree) Then DV62_PanelHeightValue = D62_PanelHeightFree.Value
            oWindow.FindDimension("Panel Width", D63_PanelWidthFree)
            If Not IsNull(D63_PanelWidthFree) Then DV63_PanelWidthValue = D63_PanelWidthFree.Value
            ' Frame width is read last, but none of these lookups depends on another, so their
            ' order does not change any result.
            oWindow.FindDimension("Frame Width", D95_FrameWidthFree)
            If Not IsNull(D95_FrameWidthFree) Then DV95_FrameWidthValue = D95_FrameWidthFree.Value
        End Sub
#End Region

#End Region

    End Class
    #End Region
#End Region


End Class
