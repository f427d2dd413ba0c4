' Holds the question-name constants and window logic for a product configuration script.
' SetSDICustomClientData decides whether the cached client details in a window's "Client Data"
' questions are stale, builds fresh values from ClientInfo, and writes them to that window and
' every sibling window under the same parent common object. BeforeWindowQuestionChangeLogic runs
' before a question change. It locks the lead-time question and runs the venting and operation
' steps. It sets the shared bByPassPerformanceFiltering flag from the group the changed question
' sits in, then picks the renaming and defaulting routines. The remaining helpers read answers and
' parse "W X H" dimension strings, returning "" or -1 when they fail.
Imports WeltaRia
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Runtime.InteropServices
Imports ZALDETIA.CommonLibrary
Imports System.Data.SqlClient

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Global Level Dimension Variables"
#End Region

    ' General Quote Dimensions
    Private Const qDIMENSION__PANEL_WIDTH As String = "Panel Width"
    ''' <summary>
    ''' These strings serve as lookup keys into a window's question groups and questions, so each
    ''' must match the configured name exactly, including spacing and case.
    ''' </summary>
    Private Const qDIMENSION__PANEL_HEIGHT As String = "Panel Height"
    Private Const qDIMENSION__FRAME_WIDTH As String = "Frame Width"
    Private Const qDIMENSION__FRAME_HEIGHT As String = "Frame Height"

#Region "Question Group Frame: Constants"

    ''' <summary>
    ''' The unit type group key is also used directly to reach the "Production Lead Time" question,
    ''' which is locked on every question change.
    ''' </summary>
    Private Const qgUNITTYPE As String = "Unit Type"
    Private Const qSLABMATERIAL As String = "Slab Material"
    Private Const qUNITFIBERGLASSTEXTURE As String = "Fiberglass Door Texture"
    Private Const qCOMMODITY As String = "Commodity Door"
    Private Const qUNITTYPE__MULLING_CONSTRUCTION_METHOD As String = "Mulling Construction Method" ' #1650
    Private Const qUNITTYPE__PACKAGING_TYPE As String = "Packaging Type" ' #1720
    Private Const qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS As String = "Direct Set Sidelite Options" ' Task #1830 - ER02068 - Event Meeting/Swing Door direct set option for Call Center to remove Epro Sidelites
    Private Const qUNITTYPE__OPERATION_VENTING As String = "Operation / Venting" ' #1871
    Private Const qUNITTYPE__HEIGHT_OF_MULL_POST As String = "Height of Mull Post (Floor to Center of Mull Post)" ' #2183
    Private Const qSWINGORIENTATION As String = "Swing Orientation"
    Private Const qUNITTYPE__PRODUCT_BRANDING As String = "Product Branding" ' Task #2417 - ER10314 – New Column BrandName Added To Product
    Private Const qUNITINTERNALOPTIONS As String = "Show Additional Options  (Internal Only)"
    Private Const qUNITTYPE__INTERNAL_PRODUCT_SKU As String = "Internal Product SKU" '#3791
    Private Const qUNITTYPE__GROUP_UPC As String = "Group UPC" '#7560
    Private Const qUNITTYPE__FIBERGLASS_MANUFACTURER As String = "Fiberglass Door Manufacturer"

    Private Const qgDISCOUNTING As String = "Discounting"
    Private Const qUNITTYPE_CLIENT_PRICEBOOK_SETTINGS As String = "Client Pricebook Setting"

    '    ''''  Question Group: Frame

    Private Const qgFRAME As String = "Frame"
    ''' <summary>
    ''' Frame group question keys; the brickmould entries separate tip-to-tip sizes from cut sizes
    ''' for both width and height.
    ''' </summary>
    Private Const qFRAME__COMPLETE_DOOR As String = "Complete Door"
    Private Const qFRAME__TRANSOM_FRAME_MATERIAL As String = "Transom Frame Material"
    Private Const qFRAME__SIDELITE_FRAME_MATERIAL As String = "Sidelite Frame Material"
    Private Const qFRAME__JAMB_THICKNESS As String = "Frame Thickness" 'Jamb Thickness
    Private Const qFRAME__JAMB_WIDTH As String = "Jamb Width"
    Private Const qFRAME__OTHER_JAMB_EXTENSION_DEPTH As String = "Other Jamb Extension Width"
    Private Const qFRAME__CUSTOM_JAMB_OVERALL_WIDTH As String = "Custom Jamb Overall Width" '#5167
    Private Const qFRAME__BASE_JAMB_DEPTH As String = "Base Jamb Depth"
    Private Const qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH As String = "Custom Exterior Jamb Extension Width"
    Private Const qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH As String = "Custom Exterior Jamb Extension Depth"
    Private Const qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH As String = "Custom Interior Jamb Extension Width"
    Private Const qFRAME__EXTERIOR_FRAME_MATERIAL As String = "Exterior Frame Material"
    Private Const qFRAME__INTERIOR_FRAME_MATERIAL As String = "Interior Frame Material"
    Private Const qFRAME__PVC_MULTIPURPOSE_MOULDING As String = "PVC Multipurpose moulding"

    Private Const qFRAME__INTERIOR_JAMB_EXTENSION_APPLICATION_METHOD As String = "Interior Jamb Extension Application Method" ' #2187
    Private Const qFRAME__SILL_TYPE As String = "Sill Type"
    Private Const qFRAME__BRICKMOULD_OR_NAIL_FIN As String = "Brickmould Or Nail Fin"
    Private Const qFRAME__SILL_EXTENDED_TO_SIT_BRICKMOULD As String = "Sill Extended to sit brickmould" ' Task #1830 - ER02068 - Event Meeting/Swing Door direct set option for Call Center to remove Epro Sidelites
    Private Const qFRAME__BRICKMOULD_SIZE As String = "Brickmould Size"
    Private Const qFRAME__BRICKMOULD_WIDTH_TIP_TO_TIP As String = "Brickmould Width (tip to tip)"
    Private Const qFRAME__BRICKMOULD_HEIGHT_TIP_TO_TIP As String = "Brickmould Height (tip to tip)"
    Private Const qFRAME__BRICKMOULD_WIDTH_CUT As String = "Brickmould Width (Cut)"
    Private Const qFRAME__BRICKMOULD_HEIGHT_CUT As String = "Brickmould Height (Cut)"
    Private Const qFRAME__SILL_DEPTH As String = "Sill Depth"
    Private Const qFRAME__BASE_SILL_DEPTH As String = "Base Sill Depth"
    Private Const qFRAME__LUMA_FRAME_VINTAGE As String = "Luma Frame Vintage"
#End Region

#Region "Question Group Door Panel: Constants"

    ''' <summary>
    ''' The door panel and sidelite panel group keys are compared against a group's BackendName when
    ''' deciding whether defaulting filters may be bypassed.
    ''' </summary>
    Private Const qgDOORPANEL As String = "Door Panel"
    Private Const qDOORPANELGLASSFAMILY As String = "Door Glass Family"
    Private Const qDOORPANELGLASSNOVATECH As String = "Novatech Glass Name"
    Private Const qDOORPANELGLASSTRIMLITE As String = "Trimlite Glass Name"
    Private Const qDOORPANELGLASSSPECIALTY As String = "Specialty Glass Name"
    Private Const qDOORPANELGLASSVERRESELECT As String = "Verre Select Glass Name" '#4380
    Private Const qDOORPANELGLASSVITREART As String = "Vitre-Art Glass Name"
    Private Const qDOORPANELGLASSODL As String = "ODL Glass Name"

    Private Const qDOORPANELGLASSSIZE As String = "Glass Size"
    Private Const qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH As String = "Custom Door Glass Size" '#2307 - 01\19\2012
    Private Const qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT As String = "Custom Door Glass Height" '#2307 - 01\19\2012

    Private Const qDOORPANELGLASSCAMING As String = "Caming Options"
    Private Const qDOORPANELGLASSQUANTITY As String = "Glass Quantity"
    Private Const qDOORPANELSTEELSLAB As String = "Steel Slab Style"
    Private Const qDOORPANELFIBERGLASSSLAB As String = "Fiberglass Slab Style"
    Private Const qDOORPANELFIBERGLASSSLABTEXTURE As String = "Fiberglass Slab Texture"
    Private Const qDOORPANELFIBERGLASSSLABMANUFACTURER As String = "Fiberglass Slab Manufacturer"
    Private Const qDOORPANELGLASS_STRENGTH As String = "Standard Glass Strength" 'Door Panel Glass: Strength
    Private Const qDOORPANELGLASS_CODE As String = "Door Glass Code"
#End Region

#Region "Question Group Sidelite Panel: Constants"
    Private Const qgSIDELITEPANEL As String = "Sidelite Panel"
    Private Const qSIDELITEGLASSFAMILY As String = "Sidelite Glass Family"
    Private Const qSIDELITEGLASSNOVATECH As String = "Sidelite Novatech Glass Name"
    Private Const qSIDELITEGLASSTRIMLITE As String = "Sidelite Trimlite Glass Name"
    Private Const qSIDELITEGLASSSPECIALTY As String = "Sidelite Specialty Glass Name"
    Private Const qSIDELITEGLASSVITREART As String = "Sidelite Vitre-Art Glass Name"
    Private Const qSIDELITEGLASSVERRESELECT As String = "Sidelite Verre Select Glass Name"
    Private Const qSIDELITEGLASSODL As String = "Sidelite ODL Glass Name"
    Private Const qSIDELITEGLASSSIZE As String = "Sidelite Glass Size"
    Private Const qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH As String = "Sidelite Custom Glass Size"
    Private Const qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT As String = "Sidelite Custom Glass Height"  '#2307 - 01\19\2012
    Private Const qSIDELITEGLASSCAMING As String = "Sidelite Caming Options"
    Private Const qSIDELITEGLASSQUANTITY As String = "Sidelite Glass Quantity"
    Private Const qSIDELITESTEELSLAB As String = "Steel Sidelite Style"
    Private Const qSIDELITEFIBERGLASSSLAB As String = "Fiberglass Sidelite Style"
    Private Const qSIDELITEFIBERGLASSSLABTEXTURE As String = "Fiberglass Sidelite Texture"
    Private Const qSIDELITEFIBERGLASSSLABMANUFACTURER As String = "Fiberglass Sidelite Manufacturer"
    Private Const qSIDELITEGLASS_STRENGTH As String = "Sidelite Standard Glass Strength" 'Sidelite Glass: Strength
    Private Const qSIDELITEGLASS_CODE As String = "Sidelite Glass Code"
#End Region

    '    ''''  Question Group:  Base Color
    Private Const qgBASECOLOR As String = "Base Color"
    Private Const qBASECOLOR__BASE_COLOR As String = "Base Color"
    Private Const qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR As String = "Exterior Aluminum Base Color"
    Private Const qBASECOLOR__INTERIOR_ALUMINUM_BASE_COLOR As String = "Interior Aluminum Base Color"

    Private Const qgGLASS As String = "Glass"
    Private Const qgPARTS As String = "Parts"

#Region "Question Group Hardware"
    Private Const qgHARDWARE As String = "Hardware"
    Private Const qHARDWARE__HINGES_ON_SIDELITE As String = "Hinges on Sidelite"
    Private Const qHARDWARE__HINGE_TYPE As String = "Hinge Type"
    Private Const qHARDWARE__BORE_HEIGHT As String = "Bore Height"
    Private Const qHARDWARE__CUSTOM_BORE_HEIGHT As String = "Custom Bore Height"
    Private Const qHARDWARE__BORE_BACKSET As String = "Bore Backset"
    Private Const qHARDWARE__BORE_REQUIREMENTS As String = "Bore Requirements"
#End Region

    '    ''''  Q Group: Peep Site
    Private Const qPEEPSITE As String = "Peep Site"
    Private Const qPEEPLOCATION As String = "Peep Location"
    Private Const qPEEPDIAMETER As String = "Peep Diameter"

    '    ''''  Q Group: Color/Finish
    Private Const qgCOLORFINISH As String = "Color / Finish"
    Private Const qCOLORFINISH__FRAME_OPTIONS_COLOR As String = "Frame Options Color"
    Private Const qCOLORFINISH__PAINT As String = "Paint"

    Private Const qCOLORFINISH__EXT_INT_PAINT_COLOR As String = "Paint Color"
    Private Const qCOLORFINISH__EXT_INT_COLOR_MATCH_DESC As String = "Color Match Description"

    Private Const qCOLORFINISH__EXTERIOR_COLOR As String = "Exterior Paint Color"
    Private Const qCOLORFINISH__EXT_PAINT_COLOR As String = "Exterior Color"
    Private Const qCOLORFINISH__EXT_COLOR_MATCH_DESC As String = "Exterior Color Match Description"

    Private Const qCOLORFINISH__EXT_FRAME_COLOR As String = "Exterior Frame Paint Colors"
    Private Const qCOLORFINISH__EXT_FRAME_COLOR_MATCH_DESC As String = "Exterior Frame Color Match Description"

    Private Const qCOLORFINISH__INTERIOR_COLOR As String = "Interior Paint Color"
    Private Const qCOLORFINISH__INT_PAINT_COLOR As String = "Interior Color"
    Private Const qCOLORFINISH__INT_COLOR_MATCH_DESC As String = "Interior Color Match Description"

    Private Const qCOLORFINISH__INT_FRAME_COLOR As String = "Interior Frame Paint Colors"
    Private Const qCOLORFINISH__INT_FRAME_COLOR_MATCH_DESC As String = "Interior Frame Color Match Description"

    '    ''''  Q Group: Discount
    Private Const qDISCOUNTING_GENERAL_DISCOUNT As String = "General discount (%)"


    Private Const qDISCOUNTING_VOLUME_REBATE As String = "Volume Rebate (%)"

    Private Const qDISCOUNTING_PICKUP_DISCOUNT As String = "Pickup Discount (%)"

    Private Const qDISCOUNTING_RONA_ADD_DISCOUNT As String = "Rona Additional Discount (%)"

    ''' <summary>
    ''' Several discount kinds come as a percentage key paired with a dollar-amount key.
    ''' </summary>
    Private Const qDISCOUNTING_FLYER_PRCT As String = "Flyer (%)"
    Private Const qDISCOUNTING_FLYER_AMOUNT As String = "Flyer ($)"

    Private Const qDISCOUNTING_PROMOTIONAL_DISCOUNT_PRCT As String = "Promotional Discount (%)"
    Private Const qDISCOUNTING_PROMOTIONAL_DISCOUNT_AMOUNT As String = "Promotional Discount ($)"

    Private Const qDISCOUNTING_BOOKING_PRCT As String = "Booking (%)"
    Private Const qDISCOUNTING_BOOKING_AMOUNT As String = "Booking ($)"

    Private Const qDISCOUNTING_LOWE_PRCT As String = "LowE (%)"
    Private Const qDISCOUNTING_LOWE_AMOUNT As String = "LowE ($)"

    ' Task #3567 - ER06118 - Add Project and Showroom Level Discounting
    Private Const qDISCOUNTING_PROJECTS_PRCT As String = "Projects (%)"
    Private Const qDISCOUNTING_PROJECTS_AMOUNT As String = "Projects ($)"

    Private Const qDISCOUNTING_SHOWROOM_PRCT As String = "Showroom (%)"
    Private Const qDISCOUNTING_SHOWROOM_AMOUNT As String = "Showroom ($)"

    Private Const qDISCOUNTING_OTHER_DISCOUNT_NAME As String = "Other discount Name"
    Private Const qDISCOUNTING_OTHER_PRCT As String = "Other (%)"
    Private Const qDISCOUNTING_OTHER_AMOUNT As String = "Other ($)"

    ''' <summary>
    ''' These names are public so that other code can reach the client data questions; the client
    ''' data methods below look up each of them inside qgCLIENTDATA.
    ''' </summary>
    Public Const qgCLIENTDATA As String = "Client Data"
    Public Const qClientdata_CLientID As String = "ClientID"
    Public Const qClientdata_GroupID As String = "ClientGroup"
    Public Const qClientdata_LastUpdate As String = "ClientLastUpdate"
    ' begin #3549
    Public Const qClientdata_ClientShipRegion As String = "ClientShipRegion"
    Public Const qClientdata_ClientTransportBucket As String = "ClientTransportBucket"
    ' end #3549

    ' begin #3549
    Private Sub SetSDICustomClientDataToWindow(ByVal ow As Window, ByVal ClientID As String, ByVal ClientGroup As String, ByVal ClientShipRegion As String, ByVal ClientTransportBucket As String, ByVal LastUpdate As String)
        ' A null window is ignored. Each question is written only if the lookup found it, so a
        ' window lacking some client data questions still receives the ones it has.
        If Not ow Is Nothing Then

            ' #3549
            Dim QLastUpdate As Question = CSSharedFunctions.GetQuestion(ow, qgCLIENTDATA, qClientdata_LastUpdate)
            ' The last-update stamp is written together with the data, so a later staleness check
            ' treats all five values as one refresh.
            Dim QClientID As Question = CSSharedFunctions.GetQuestion(ow, qgCLIENTDATA, qClientdata_CLientID)
            Dim QClientGroup As Question = CSSharedFunctions.GetQuestion(ow, qgCLIENTDATA, qClientdata_GroupID)
            ' begin #3549
            Dim QClientShipRegion As Question = CSSharedFunctions.GetQuestion(ow, qgCLIENTDATA, qClientdata_ClientShipRegion)
            Dim QClientTransportBucket As Question = CSSharedFunctions.GetQuestion(ow, qgCLIENTDATA, qClientdata_ClientTransportBucket)
            ' end #3549

            If Not QLastUpdate Is Nothing Then QLastUpdate.CurrentStringValue = LastUpdate
            If Not QClientID Is Nothing Then QClientID.CurrentStringValue = ClientID
            If Not QClientGroup Is Nothing Then QClientGroup.CurrentStringValue = ClientGroup
            ' begin #3549
            If Not QClientShipRegion Is Nothing Then QClientShipRegion.CurrentStringValue = ClientShipRegion
            If Not QClientTransportBucket Is Nothing Then QClientTransportBucket.CurrentStringValue = ClientTransportBucket
            ' end #3549
        End If
    End Sub

    ''' <summary>
    ''' Refreshes client data only when the stamp question says it is missing or stale. If the stamp
    ''' question itself cannot be found, bUpdate stays False and nothing is written.
    ''' </summary>
    Private Sub SetSDICustomClientData(ByVal ow As Window)
        Dim ClientID As String = ""
        Dim ClientGroup As String = ""
        Dim ClientShipRegion As String = ""       ' #3549
        Dim ClientTransportBucket As String = ""  ' #3549
        Dim LustUpdate As String = ""
        ' The time is captured once, so this window and its siblings all receive the same stamp.
        Dim tmpnow As DateTime = Now
        Dim bUpdate As Boolean = False
        Dim QLastUpdate As Question = CSSharedFunctions.GetQuestion(ow, qgCLIENTDATA, qClientdata_LastUpdate)

        If Not QLastUpdate Is Nothing Then
            ' "UNANSWERED" in any letter case means the data was never filled in, so a refresh is
            ' forced.
            If QLastUpdate.CurrentStringValue.ToUpper = "UNANSWERED" Then
                bUpdate = True
            ElseIf Val(QLastUpdate.CurrentStringValue) > 0 Then
                ' get last update datetime
                Dim OldDateTime As DateTime = DateTime.FromFileTime(Val(QLastUpdate.CurrentStringValue))
                ' The stamp is a FileTime number read with Val. Only the Days and Hours parts of
                ' the span are tested: 13 hours old gives Days 0 and Hours 13, so it refreshes. 12
                ' hours 40 minutes gives Hours 12, so it does not. 1 day 1 hour gives Days 1, so
                ' it refreshes.
                Dim tmp As TimeSpan = Now - OldDateTime
                If tmp.Days > 0 Or tmp.Hours > 12 Then bUpdate = True   ' >12 hrs
            Else
                ' A stamp that Val reads as zero or less, including non-numeric text, also forces
                ' a refresh.
                bUpdate = True
            End If
        End If

        ' When client information is absent, region and transport bucket fall back to "-",
        ' alongside the "None" markers for ID and group.
        If bUpdate Then
            'The IntegrationID stores the client id in Epicor; ExtraField 5 stores the client group.
            'If the information does not exist, "None" is saved so the user knows that it does not exist.
            ClientID = "None"
            ClientGroup = "None"
            ' begin #3549
            ClientShipRegion = "-"
            ClientTransportBucket = "-"
            ' end #3549

            If ClientInfo Is Nothing = False Then
                If ClientInfo.IntegrationID Is Nothing = False Then
                    ClientID = ClientInfo.IntegrationID.ToUpper
                End If
                ClientGroup = ClientInfo.ExtraField(5)
                ' ID and group are replaced only when exactly empty, while region and bucket below
                ' are tested with spaces stripped, so an all-space value counts as blank only for
                ' those two.
                If ClientID = "" Then ClientID = "None"
                If ClientGroup = "" Then ClientGroup = "None"
                ' begin #3549
                If Not ClientInfo.DatabaseShippingInfo Is Nothing _
                   AndAlso ClientInfo.DatabaseShippingInfo.State Is Nothing = False Then
                    ' The database shipping state is preferred. The plain shipping state is
                    ' consulted only when the database value is missing or blank after removing
                    ' spaces.
                    ClientShipRegion = ClientInfo.DatabaseShippingInfo.State
                End If

                If ClientShipRegion.Replace(" ", "") = "" Then
                    If Not ClientInfo.ShippingInfo Is Nothing _
                       AndAlso ClientInfo.ShippingInfo.State Is Nothing = False Then
                        ClientShipRegion = ClientInfo.ShippingInfo.State
                    End If
                End If

                ' The transport bucket comes from extra field 19. If it is blank after removing
                ' spaces, it becomes "-" like the region.
                ClientTransportBucket = ClientInfo.ExtraField(19)
                If ClientShipRegion.Replace(" ", "") = "" Then ClientShipRegion = "-"
                If ClientTransportBucket.Replace(" ", "") = "" Then ClientTransportBucket = "-"
                ' end #3549

            Else
                ClientID = "None"
                ClientGroup = "None"
                ' begin #3549
                ClientShipRegion = "-"
                ClientTransportBucket = "-"
                ' end #3549
            End If

            ' #3549
            SetSDICustomClientDataToWindow(ow, ClientID, ClientGroup, ClientShipRegion, ClientTransportBucket, tmpnow.ToFileTime.ToString)
            ' The stamp is stored as a FileTime string, the same form the staleness check reads
            ' back. Siblings get identical values and stamp, so they see fresh data on their own
            ' next check.
            If Not ow.ParentCommon Is Nothing Then
                ' #3549
                SetSDICustomData_SynchData(ow.ParentCommon, ow, ClientID, ClientGroup, ClientShipRegion, ClientTransportBucket, tmpnow.ToFileTime.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks every window of the common object and skips the source window, which has already been
    ''' written by the caller.
    ''' </summary>
    Private Sub SetSDICustomData_SynchData(ByVal oc As VSACommon, ByVal sourcewindow As Window, ByVal ClientID As String, ByVal ClientGroup As String, ByVal ClientShipRegion As String, ByVal ClientTransportBucket As String, ByVal LastUpdate As String)
        Dim ow As Window
        For Each ow In oc.Windows
            If ow.Equals(sourcewindow) = False Then
                ' #3549
                SetSDICustomClientDataToWindow(ow, ClientID, ClientGroup, ClientShipRegion, ClientTransportBucket, LastUpdate)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Custom handling before a question change. The whole body is timed by a performance counter
    ''' that is stopped at the end only when it was created.
    ''' </summary>
    Public Overrides Sub BeforeWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow)

        'This performance bucket measures the entire code of this event, under the method name.
        Dim bucket As ParadigmPerformance = CreateStartPerformanceCounter(CType(window, Window), "PK210 - BeforeWindowQuestionChangeLogic", "")

        ' Base class processing runs before any of the custom steps below.
        MyBase.BeforeWindowQuestionChangeLogic(NewQuestion, OldQuestion, window)

        'To support '79, Production Lead Time will be grayed out & prompt messages will be displayed when a user tries to manually enter a value 
        'in the Production Lead Time field on the Unit Shipment tab in Paradigm
        If window.QuestionGroups(qgUNITTYPE).Questions("Production Lead Time") Is Nothing = False Then window.QuestionGroups(qgUNITTYPE).Questions("Production Lead Time").Locked = True
        ' Windows in series 20 skip the venting, operation and defaulting steps entirely, and only
        ' have the bypass flag cleared.
        If window.SeriesID <> 20 Then

            'Call SetUnitConfigurationOperationVenting Sub
            SetUnitConfigurationOperationVenting(window)

            'Call FilterSidelitesConfigurationOperationVenting Sub
            FilterSidelitesConfigurationOperationVenting(window.ParentWindowset, window)

            'Call SetUnitOperationFromConfigurationOperation Sub
            SetUnitOperationFromConfigurationOperation(window)

            ' #2318 - added a global productline checking code into the "BeforeWindowQuestionChangeLogic" event.

            'This block of code is used to determine whether to run the custom defaulting function.
            'If the product has a door panel or a sidelite, then we need to run it.
            ' otherwise, we  want to block it.  for more information about what locations it is blocking
            ' see the notes with #1726
            ' NewQuestion may be from frame Question group or any thing except of "Door Panel", "Sidelite Panel"

            Try
                ' bByPassPerformanceFiltering becomes False only when the changed question belongs
                ' to the door panel or sidelite panel group. It becomes True for any other group
                ' or when no owning group is found.
                Dim qgroup As QuestionGroup = findQuestionGroupIBelongTo(window, NewQuestion)
                If Not qgroup Is Nothing Then
                    If qgroup.BackendName = qgDOORPANEL Or qgroup.BackendName = qgSIDELITEPANEL Then
                        Dim bDoor As Boolean = IsDoor(window.ProductType) ' switched to socket function vs calling ProductType.Code.ToString.StartsWith("D")
                        bByPassPerformanceFiltering = False

                    Else
                        bByPassPerformanceFiltering = True
                    End If
                Else
                    bByPassPerformanceFiltering = True
                End If
            Catch ex As Exception
                ' Any exception during the group lookup leaves the flag False, the same outcome as
                ' a panel question.
                bByPassPerformanceFiltering = False
            End Try


            ' Product type 1 always clears the flag. For example, a frame question on such a
            ' product first sets it True above, then back to False here.
            If window.ProductType = 1 Then
                bByPassPerformanceFiltering = False
            End If
            ' end #2318

            ' Begin #4203
            If (CSSharedFunctions.IsThisAHingeDoor(window)) Then
                ' The hinge-door test is evaluated first. A hinge door runs both renaming and
                ' defaulting, any other swing door runs only renaming, and every remaining product
                ' runs only defaulting.
                Call OutswingExtensionRenaming(window)
                Call Load_Custom_Defaulting(window)
            ElseIf window.ProductType = ProductTypes.SwingDoor Then
                Call OutswingExtensionRenaming(window)
            Else
                Call Load_Custom_Defaulting(window)
            End If
            'END #4203
        Else
            ' In series 20 the flag is always cleared, whatever question changed.
            bByPassPerformanceFiltering = False

        End If

        If Not bucket Is Nothing Then bucket.Stop()

    End Sub

    ''' <summary>
    ''' Returns the current answer's backend name in upper case. It returns "" when the group,
    ''' question or answer name is missing, or on any exception, so callers cannot tell these cases
    ''' apart.
    ''' </summary>
    <Obsolete("Use the function in CS_SharedFunctions instead.")>
    Private Function GetAnswerBackendName(ByVal oWindow As Window,
                                           ByVal QuestionGroupName As String, _
                                           ByVal QuestionName As String) As String

        Try

            Dim oGroup As QuestionGroup = oWindow.QuestionGroups(QuestionGroupName)
            If Not oGroup Is Nothing Then
                Dim oQuestion As Question = oGroup.Questions(QuestionName)
                If Not oQuestion Is Nothing Then
                    If Not oQuestion.CurrentAnswerBackendName Is Nothing Then
                        Return oQuestion.CurrentAnswerBackendName.ToUpper
                    End If
                End If
            End If
            Return ""

        Catch ex As Exception
            Return ""
        End Try
    End Function

#Region "Fix for #1031"
    ''' <summary>
    ''' Returns the current float value, or -1 when the group or question is missing or a lookup
    ''' throws. A question genuinely holding -1 looks the same as a failure.
    ''' </summary>
    <Obsolete("Use the function in CS_SharedFunctions instead.")>
    Private Function GetAnswerFloatValue(ByVal oWindow As Window, _
                                         ByVal QuestionGroupName As String, _
                                         ByVal QuestionName As String) As Single

        Try

            Dim oGroup As QuestionGroup = oWindow.QuestionGroups(QuestionGroupName)
            If Not oGroup Is Nothing Then
                Dim oQuestion As Question = oGroup.Questions(QuestionName)
                If Not oQuestion Is Nothing Then
                    Return oQuestion.CurrentFloatValue
                End If
            End If
            Return -1

        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Width is the part before the " X " separator and height is the part after it; both delegate
    ''' to the shared parser.
    ''' </summary>
    Private Function parseDimensionStringWidth(ByVal dimensionString As String) As Double
        parseDimensionStringWidth = parseDimensionStringValue(dimensionString, 0)
    End Function
    Private Function parseDimensionStringHeight(ByVal dimensionString As String) As Double
        parseDimensionStringHeight = parseDimensionStringValue(dimensionString, 1)
    End Function
    ''' <summary>
    ''' Parses strings such as "35 1/2 X 79 3/4". Width gives 35 + 1/2 = 35.5 and height gives 79 +
    ''' 3/4 = 79.75. Text without the exact uppercase " X " separator returns -1.
    ''' </summary>
    Private Function parseDimensionStringValue(ByVal dimensionString As String, ByVal componentIndex As Integer) As Double
        Try
            Dim tmp As Double = -1
            If dimensionString.Contains(" X ") Then
                Dim dimStrArray() As String = Split(dimensionString, " X ")
                Dim parts() As String = Split(dimStrArray(componentIndex).Trim, " ")
                ' A single token is read with Val, which stops at the first non-numeric character,
                ' so "80in" yields 80. Tokens after the second are ignored.
                If UBound(parts) = 0 Then tmp = Val(parts(0))
                If UBound(parts) > 0 Then
                    ' The second token must contain a slash: "35 1" makes temp(1) out of range,
                    ' which the Catch turns into -1. A zero denominator does not throw, because
                    ' Double division by zero yields infinity instead.
                    Dim temp() As String = Split(parts(1).Trim, "/")
                    Dim rn As String = temp(0)
                    Dim rd As String = temp(1)
                    tmp = Val(parts(0)) + (Val(rn) / Val(rd))
                End If
            End If
            Return tmp
        Catch
            Return -1
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Finds the group that owns a question by scanning every question in every group and comparing
    ''' QuestionIDs. The first match wins and Nothing is returned when there is none. The scan costs
    ''' groups times questions and runs on each question change.
    ''' </summary>
    Private Function findQuestionGroupIBelongTo(ByVal oWindow As Window, ByVal myquestion As Question) As QuestionGroup
        'Loop on all question groups
        Dim i As Integer
        Dim j As Integer
        Dim qID As Guid

        findQuestionGroupIBelongTo = Nothing

        ' Null group or question collections are skipped rather than dereferenced.
        If Not oWindow.QuestionGroups Is Nothing Then
            For i = 0 To oWindow.QuestionGroups.Count - 1
                If Not oWindow.QuestionGroups.Item(i).Questions Is Nothing Then
                    'Then loop through all questions inside the question group object
                    For j = 0 To oWindow.QuestionGroups.Item(i).Questions.Count - 1
                        'find out if the question belongs to this question group
                        qID = oWindow.QuestionGroups.Item(i).Questions.Item(j).QuestionID
                        ' The GUIDs are compared through their string forms; equal GUIDs always
                        ' format to equal strings.
                        If qID.ToString = myquestion.QuestionID.ToString Then
                            findQuestionGroupIBelongTo = oWindow.QuestionGroups.Item(i)
                            ' leave both loops
                            j = oWindow.QuestionGroups.Item(i).Questions.Count
                            ' Setting both counters to their Count values makes both loops end
                            ' once Next increments past the upper bound. This leaves the loops
                            ' early without Exit statements.
                            i = oWindow.QuestionGroups.Count
                        End If
                    Next
                End If
            Next
        End If

    End Function

End Class
