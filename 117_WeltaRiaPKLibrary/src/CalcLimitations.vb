Imports ZALDETIA.CommonLibrary
Imports WeltaRia

''' <summary>
''' Custom derivation of the parent class. Override methods to add functionality specific to this implementation.
''' </summary>
''' <remarks>
'''   Supported Overriding Functions:
''' 	<para>
'''   <code>
'''     Public Overridable Function CustomCondition(ByVal strMethodName As String, ByVal args As CustomWindowLimitationConditionParam) As Boolean
''' 
'''     Public Overridable Function CustomCondition(ByVal strMethodName As String, ByVal args As CustomWindowSetLimitationConditionParam) As Boolean
''' 
'''     Public Overridable Function CustomCondition(ByVal strMethodName As String, ByVal args As CustomWrappingLimitationConditionParam) As Boolean
'''     
''' 
'''     Public Overridable Sub CustomAction(ByVal strMethodName As String, ByRef args As CustomWindowLimitationActionParam)
''' 
'''     Public Overridable Sub CustomAction(ByVal strMethodName As String, ByRef args As CustomWindowSetLimitationActionParam)
''' 
'''     Public Overridable Sub CustomAction(ByVal strMethodName As String, ByRef args As CustomWrappingLimitationActionParam)
''' 
'''     Public Overridable Function CloneInstance() As GeneratedScript_CalcLimitations
'''   </code>
'''   </para>
''' </remarks>
Partial Public Class CalcLimitations
	Inherits GeneratedScript_CalcLimitations

	Private Const qgUNITTYPE As String = "Unit Type"
	Private Const qCOMMODITY As String = "Commodity Door"
	Private Const qFACTORYMULLING As String = "Mulling Construction Method"
	
	Private Const qSLABMATERIAL As String = "Slab Material"
	Private Const qUNITFIBERGLASSTEXTURE As String = "Fiberglass Door Texture"

	Private Const qgFRAME As String = "Frame"
	Private Const qOTHERJAMBDEPTH As String = "Other Jamb Extension Width"

	Private Const qCUSTOMJAMBDEPTH As String = "Custom Jamb Overall Width"
	Private Const qSILLDEPTH As String = "Sill Depth"
	Private Const qCOMMERCIALSILLDEPTH As String = "Handicapped Sill Depth"

	Private Const qgDOORPANEL As String = "Door Panel"
	Private Const qDOORPANELGLASSFAMILY As String = "Door Glass Family"
	Private Const qDOORPANELGLASSSIZE As String = "Glass Size"
	Private Const qDOORPANELGLASSCAMING As String = "Caming Options"
	Private Const qDOORPANELGLASSNOVATECH As String = "Novatech Glass Name"
	Private Const qDOORPANELGLASSTRIMLITE As String = "Trimlite Glass Name"
	Private Const qDOORPANELGLASSSPECIALTY As String = "Specialty Glass Name"
	Private Const qDOORPANELGLASSVERRESELECT As String = "Verre Select Glass Name"
	Private Const qDOORPANELGLASSQUANTITY As String = "Glass Quantity"
	Private Const qDOORPANEL__STEEL_SLAB_STYLE As String = "Steel Slab Style"
	Private Const qDOORPANEL__FIBERGLASS_SLAB_STYLE As String = "Fiberglass Slab Style"
	Private Const qgSIDELITEPANEL As String = "Sidelite Panel"
	Private Const qSIDELITEGLASSFAMILY As String = "Sidelite Glass Family"
	Private Const qSIDELITEGLASSSIZE As String = "Sidelite Glass Size"
	Private Const qSIDELITEGLASSCAMING As String = "Sidelite Caming Options"
	Private Const qSIDELITEGLASSNOVATECH As String = "Sidelite Novatech Glass Name"
	Private Const qSIDELITEGLASSTRIMLITE As String = "Sidelite Trimlite Glass Name"
	Private Const qSIDELITEGLASSSPECIALTY As String = "Sidelite Specialty Glass Name"
	Private Const qSIDELITEGLASSVERRESELECT As String = "Sidelite Verre Select Glass Name"
	Private Const qSIDELITEGLASSQUANTITY As String = "Sidelite Glass Quantity"

	Private Const qgGLASS As String = "Glass"
	Private Const qgPARTS As String = "Parts"
	Private Const qgHARDWARE As String = "Hardware"
	Private Const qHARDWARE__HARDWARE_TYPE As String = "Hardware Type"
	Private Const qPEEPSITE As String = "Peep Site"
	Private Const qPEEPLOCATION As String = "Peep Location"
	Private Const qPEEPDIAMETER As String = "Peep Diameter"
	Private Const qHINGETYPE As String = "Hinge Type"
	Private Const qgCOLORFINISH As String = "Color / Finish"
	Private Const qUNITINTERNALOPTIONS As String = "Show Additional Options  (Internal Only)"

	Private Const qgFFRAME As String = "Frame"
	Private Const qFRAMEJAMBDEPTH As String = "Jamb Width"
    
#Region "Customized Special Order"

	''' <summary>
	''' Evaluate a customized condition such as special order for a window
	''' </summary>
	Protected Overrides Function CustomCondition(ByVal FunctionName As String, ByVal Params As NonCS_CalcLimitations.CustomWindowLimitationConditionParam) As Boolean
		' In DebugMode both IsFrench and IsEnglish answer True. Without a window or parent common,
		' neither returns here and the name falls through to the checks below.
		Select Case FunctionName
			'special order code
			Case "IsFrench"
				If DebugMode = True Then
					Return True
				Else
					If Not Params.Window Is Nothing Then
						If Not Params.Window.ParentCommon Is Nothing Then
							Return TranslateToFrench(Params.Window.ParentCommon)
						End If
					End If
				End If
			Case "IsEnglish"
				If DebugMode = True Then
					Return True
				Else
					If Not Params.Window Is Nothing Then
						If Not Params.Window.ParentCommon Is Nothing Then
							Return TranslateToEnglish(Params.Window.ParentCommon)
						End If
					End If
				End If

		End Select
		' Any exception in this block is swallowed and the condition is answered by the base class
		' instead.
		Try
			'=========================================================================
			'This code added to check any client
			'=========================================================================
			If (FunctionName.Contains("IsClientID")) Then
				If DebugMode = True Then
					Return True
				End If
				If Not clientInfo Is Nothing Then
					Dim sIntegrationID As String = clientInfo.IntegrationID.ToString()
					' The whole name is compared without case against "IsClientID" plus the
					' integration ID. For example, "isclientid42" is True only for integration ID
					' 42. A name that does not match continues to the Select Case below and then
					' to the base class.
					If UCase(FunctionName) = UCase("IsClientID" & sIntegrationID) Then
						Return True
					End If
				End If
				'=========================================================================
				'REQ 247: Check if the window is a slider
				'=========================================================================
			ElseIf (FunctionName.Contains("IsPanelWidthGreaterThan")) Then
				If IsThisASliderDoor(Params.Window) = False Then
					Try
						' The text after the prefix is the limit. For example,
						' "IsPanelWidthGreaterThan36" with a panel width of 36.5 gives True, and
						' 36 gives False. Single.Parse follows the current culture's number
						' format. A parse failure returns False rather than asking the base class.
						Dim sPanelWidth As String = Replace(FunctionName, "IsPanelWidthGreaterThan", "")
						Dim fPanelWidthToCompareTo As Single = Single.Parse(sPanelWidth)
						Dim dPanelWidth As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(Params.Window, "Panel Width")

						If dPanelWidth > fPanelWidthToCompareTo Then
							Return True
						Else
							Return False
						End If
					Catch ex As Exception
						Return False
					End Try
				Else
					Return False
				End If
				'********************************************************************************
				'- DE1134 - PK225.589 - Start - slider door
				'********************************************************************************
			ElseIf (FunctionName.Contains("IsThisASeries")) Then
				'********************************************************************************
				'- DE1134 - PK225.589 - End 
				'********************************************************************************
				Try
					'********************************************************************************
					'- DE1134 - PK225.589 - Start
					'********************************************************************************
					If Not Params.Window.ParentCommon Is Nothing Then
						Dim SeriesNumberInString As String = Replace(FunctionName, "IsThisASeries", "")
						' The suffix is the series number, so "IsThisASeries24" checks series 24.
						' A non-integer suffix is swallowed and falls through to the base class.
						Dim SeriesNumber As Integer = Integer.Parse(SeriesNumberInString)
						Return CSSharedFunctions.IsThisASeries(Params.Window.ParentCommon, SeriesNumber)
						'********************************************************************************
						'- DE1134 - PK225.589 - End 
						'********************************************************************************
					End If
				Catch ex As Exception

				End Try

			ElseIf FunctionName.ToUpper = "ISUSACUSTOMER" Then
				'****************************************************************
				'Enabled this for BVPLUS6-- Client ID comming as null
				'********************************************************************************
				'- DE1215 - PK225.591 - start
				'********************************************************************************
				Dim sIntegrationID As String = ""
				Try
					If Params.Window Is Nothing = False Then
						If Params.Window.clientInfo Is Nothing = False Then
							If Params.Window.clientInfo.IntegrationID Is Nothing = False Then
								sIntegrationID = Params.Window.clientInfo.IntegrationID
							End If
						End If
					End If
				Catch ex As Exception

				End Try
				If sIntegrationID <> "" Then
					Return CSSharedFunctions.isUSAClientOnCanadianPriceList(sIntegrationID)
				Else
					Return False
				End If
				'********************************************************************************
				'- DE1215 - PK225.591 - end
				'********************************************************************************
			End If

			' Cases that do not return fall through to MyBase.CustomCondition. This happens when a
			' needed object is Nothing or nothing matched, as in HasAnyMulledDSSidelites. A
			' Nothing Params.Window throws in the cases that do not test it, and the outer Catch
			' also sends those to the base class.
			Select Case FunctionName
				Case "ValidateCommodityOptions"
					Return ValidateCommodityOptions(Params.Window.ParentCommon)
				Case "ValidateBoxToBoxOptions"
					Return ValidateBoxToBoxOptions(Params.Window.ParentCommon)
				Case "ValidateCommercialSillVSJamb"
					Return ValidateCommercialSillVSJamb(Params.Window.ParentCommon)
					'-- DE1029 - PK225.584 - check if the direct set is mulled as sidelite/top lite
				Case "IsDirectSetMulledAsSidelite"
					Return IsDirectSetMulledAsSidelite(Params.Window)
				Case "IsDirectSetMulledAsToplite"
					Return IsDirectSetMulledAsToplite(Params.Window)

					'********************************************************************************
					'- DE13 - PK225.478 - Start
					'********************************************************************************
				Case "HasWeldedPVCUnits"
					If Not Params.Window.ParentCommon Is Nothing Then
						Return HasWeldedPVCUnits(Params.Window.ParentCommon)
					Else
						Return False
					End If
					'********************************************************************************
					'- DE13 - PK225.478 - End
					'********************************************************************************
				Case "IsSteelSlabVisible"
					If Not Params.Window Is Nothing Then
						Return IsSteelSlabVisibleForWindow(Params.Window)
					End If
				Case "ValidatePartSearchResults"
					If Not Params.Window Is Nothing Then
						Return ValidatePartSearchResults(Params.Window)
					Else
						Return False
					End If
					'********************************************************************************
					'- DE1234 - PK225.481 - Start
					'********************************************************************************
				Case "HasAnyMulledDSSidelites"
					If Not Params.Window.ParentCommon Is Nothing Then
						For Each ow As WeltaRia.Window In Params.Window.ParentCommon.Windows
							If CSSharedFunctions.IsDirectSetMulledAsSidelite(ow) Then
								Return True
							End If
						Next
					End If
					'********************************************************************************
					'- DE1234 - PK225.481 - End 
					'********************************************************************************
				Case "ValidateSTDGlassTypeOnAllUnits"
					If Not Params.Window.ParentCommon Is Nothing Then
						Return ValidateSTDGlassTypeOnAllUnits(Params.Window.ParentCommon)
					End If
					'********************************************************************************
					'- DE996 - PK225.583 - Start
					'********************************************************************************
				Case "IsToplitePresent"
					Try
						If Not Params.Window.ParentCommon Is Nothing Then
							Return IsToplitePresent(Params.Window.ParentCommon)
						End If
					Catch ex As Exception

					End Try
					'********************************************************************************
					'- DE996 - PK225.583 - End 
					'********************************************************************************
				Case "IsJambDepthLessThanSillDepth"
					Return IsJambDepthLessThanSillDepth(Params.Window)

				Case "AnyPaintSetToColorMatch"
					If Not Params.Window Is Nothing Then
						Return AnyPaintSetToColorMatch(Params.Window)
					End If
			End Select
		Catch ex As Exception

		End Try

		Return MyBase.CustomCondition(FunctionName, Params)

	End Function

	''' <summary>
	'''   Evaluate a customized condition
	''' </summary>
	Protected Overrides Function CustomCondition(ByVal FunctionName As String, ByVal Params As NonCS_CalcLimitations.CustomWindowSetLimitationConditionParam) As Boolean
		' Only a True answer is returned directly. A False answer still lets the base class answer
		' the same name.
		Dim boRetVal As Boolean = False
		Select Case FunctionName.ToUpper

			' The name is compared in upper case, so any casing of "IsMulledOnBVP2023" matches;
			' series 24 is the one checked.
			Case "ISMULLEDONBVP2023"
				'******************************************************************************** 
				'-BVP2023
				'******************************************************************************** 
				boRetVal = IsMulledOnSpecificSeries(Params.WindowSet, 24)

		End Select

		If boRetVal Then Return boRetVal
		Return MyBase.CustomCondition(FunctionName, Params)
	End Function

	''' <summary>
	'''   Evaluate a customized condition on the wrapping assembly level
	''' </summary>
	Protected Overrides Function CustomCondition(ByVal FunctionName As String, ByVal Params As NonCS_CalcLimitations.CustomWrappingLimitationConditionParam) As Boolean
		Return MyBase.CustomCondition(FunctionName, Params)
	End Function

	''' <summary>
	''' Perform a customized action on a window level
	''' </summary>
	''' <param name="FunctionName">
	'''   The key used to identify the properties to modify.
	''' </param>
	''' <param name="Params">Object containing the properties to modify.</param>
	Protected Overrides Sub CustomAction(ByVal FunctionName As String, ByRef Params As NonCS_CalcLimitations.CustomWindowLimitationActionParam)
		' Both cases add the same special order limitation and set CustomProcess. They differ only
		' in which glass size question the limitation points to. Nothing is added when the window
		' or its parent common is Nothing.
		Select Case FunctionName
			Case "SetWindowToSpecialOrder_DoorCustomSize"
				If Not Params.Window Is Nothing Then
					If Not Params.Window.ParentCommon Is Nothing Then
						Dim ltnsErrorToAdd As New Limitations
						ltnsErrorToAdd.LimitationLevel = LimitationLevels.SpecialOrder
						ltnsErrorToAdd.LimitationType = LimitationTypes.LimitationOnEntry
						ltnsErrorToAdd.Message = "This door shall have to be approved by engineering due to: custom glass size."
						' The French text replaces the English one only when the common is set to
						' translate to French.
						If TranslateToFrench(Params.Window.ParentCommon) Then
							ltnsErrorToAdd.Message = "Cette porte devra être approuvée par le département d'ingénierie.  Raison: grandeur de verre personnalisée."
						End If
						ltnsErrorToAdd.ReferenceToSource = GetQuestion(Params.Window, qgDOORPANEL, qDOORPANELGLASSSIZE)
						Params.Window.ParentCommon.LimitationErrors.Add(ltnsErrorToAdd)
						'special order code
						Params.Window.ParentCommon.CustomProcess = True
					End If
				End If
			Case "SetWindowToSpecialOrder_SideliteCustomSize"
				If Not Params.Window Is Nothing Then
					If Not Params.Window.ParentCommon Is Nothing Then
						Dim ltnsErrorToAdd As New Limitations
						ltnsErrorToAdd.LimitationLevel = LimitationLevels.SpecialOrder
						ltnsErrorToAdd.LimitationType = LimitationTypes.LimitationOnEntry
						ltnsErrorToAdd.Message = "This door shall have to be approved by engineering due to: custom glass size."
						If TranslateToFrench(Params.Window.ParentCommon) Then
							ltnsErrorToAdd.Message = "Cette porte devra être approuvée par le département d'ingénierie.  Raison: grandeur de verre personnalisée."
						End If
						ltnsErrorToAdd.ReferenceToSource = GetQuestion(Params.Window, qgSIDELITEPANEL, qSIDELITEGLASSSIZE)
						Params.Window.ParentCommon.LimitationErrors.Add(ltnsErrorToAdd)
						'special order code
						Params.Window.ParentCommon.CustomProcess = True
					End If
				End If
		End Select
	End Sub

#End Region

#Region "Private Helper Function"
	''' <summary>
	''' Hashtable.Add throws on an existing key, so an existing entry is overwritten instead.
	''' </summary>
	Public Sub AddToPropertyBag(ByVal APropertyBag As Hashtable, ByVal Key As Object, ByVal Value As Object)

		If APropertyBag.Contains(Key) Then
			APropertyBag(Key) = Value
		Else
			APropertyBag.Add(Key, Value)
		End If

	End Sub

	''' <summary>
	''' Returns Nothing when the bag is Nothing or the key is absent.
	''' </summary>
	Public Function FindProperty(ByVal APropertyBag As Hashtable, ByVal FindKey As Object) As Object
		Dim o As Object = Nothing

		If Not IsNothing(APropertyBag) Then
			o = APropertyBag(FindKey)
		End If

		Return o

	End Function

	''' <summary>
	''' Wrap units are skipped. The result is True on the first other unit whose SeriesID matches,
	''' and False for a Nothing window set.
	''' </summary>
	Private Function IsMulledOnSpecificSeries(ByVal ows As AWindowset, ByVal seriesID As Integer) As Boolean
		Dim returnValue As Boolean = False

		If Not ows Is Nothing Then
			For Each ow As WeltaRia.Window In ows.Windows
				If ow.ProductType <> ProductTypes.Wrap Then
					If ow.SeriesID = seriesID Then
						returnValue = True
						Exit For
					End If
				End If
			Next
		End If

		Return returnValue
	End Function

	''' <summary>
	''' Returns the value cached in PropertyBag under the given key, or Nothing.
	''' </summary>
	Private Function GetDataSet(ByVal Model As String) As Object
		Dim o As Object = Nothing

		Dim oParams As Object() = New Object(1) {}
		Dim strMethodName As String = "FindProperty"
		oParams(0) = PropertyBag
		oParams(1) = Model
		o = FindProperty(PropertyBag, Model)

		Return o
	End Function

	''' <summary>
	''' Results are cached in PropertyBag keyed by the SQL text. A cached value that cannot be
	''' assigned to a DataTable is ignored and the query is run again. After a query, whatever oDT
	''' holds is cached, so later calls with the same SQL skip the database.
	''' </summary>
	Private Sub FillAttributeDataset(ByVal strSQL As String, ByRef oDT As DataTable)
		Dim bAttempt As Boolean = True

		'Attempt to set the data as a table
		Dim o As Object = GetDataSet(strSQL)
		If Not IsNothing(o) Then
			Try
				oDT = o
				bAttempt = False
			Catch ex As Exception

			End Try
		End If

		If bAttempt = True Then
			Dim oDA As New PKDataAccess(Me)
			Dim oDS As DataSet

			oDS = oDA.ExecuteQuery(strSQL)

			If Not oDS Is Nothing AndAlso oDS.Tables.Count > 0 Then
				oDT = oDS.Tables(0)
			End If

			AddToPropertyBag(PropertyBag, strSQL, oDT)
		End If
	End Sub

	''' <summary>
	''' True when the steel slab style question of the window is visible
	''' </summary>
	Private Function IsSteelSlabVisibleForWindow(ByVal owindow As WeltaRia.Window) As Boolean
		' Visible is the default. A missing question group or question throws, is swallowed, and
		' leaves the answer True. Sidelites are judged by their own steel style question, every
		' other product type by the door panel's.
		Dim bIsvisible As Boolean = True
		Select Case owindow.ProductType
			Case ProductTypes.Sidelite
				Try
					If owindow.QuestionGroups(qgSIDELITEPANEL).Questions("Steel Sidelite Style").Visible = False Then
						bIsvisible = False
					End If

				Catch ex As Exception

				End Try

			Case Else
				Try
					If owindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANEL__STEEL_SLAB_STYLE).Visible = False Then
						bIsvisible = False
					End If

				Catch ex As Exception

				End Try
		End Select
		Return bIsvisible
	End Function

#End Region

#Region "Manage Limitations"

#Region "GetAvailableLimitations"
	''' <summary>
	'''   Returns the limitations that should be calculated directly.
	''' </summary>
	''' <returns>
	'''   A list containing the metadata of the limitations that should be calculated directly.
	''' </returns>
	Public Overrides Function GetAvailableLimitations(common As WeltaRia.VSACommon) As SharedLibrary.LimitationMetaDataList
		Dim liReturnList As SharedLibrary.LimitationMetaDataList

		liReturnList = MyBase.GetAvailableLimitations(common)

		Return liReturnList
	End Function
#End Region

#Region "CalculateCustomLimitation"
	''' <summary>
	'''   Calculates the given limitation.
	''' </summary>
	''' <param name="SourceMetaLimitation">
	'''   The limitation to calculate
	''' </param>
	''' <param name="ReturnLimitation">
	'''   The resulting limitation.
	''' </param>
	''' <returns>
	'''   True when a limitation is bound, false otherwise.
	''' </returns>
	''' <remarks>
	'''   In order to create a calculated limitation the limitation metadata must be marked with the following information:
	'''   Source = Custom
	'''   CodeTable Key = The name of the function that is responsible for calculating the limitation. e.g. "CalcAverageWidth"
	'''   To ensure that the custom function name is unique, it must be prefixed with "Calc". e.g. "CalcAverageWidth"
	'''   When a limitation is one of the standard limitation generated for a custom code table, it can be calculated automatically
	'''   by only overriding the CustomCodeTable functions of the parent class. There are no limitations in how complex this 
	'''   function override can become.
	''' </remarks>
	Public Overrides Function CalculateCustomLimitation(ByVal SourceMetaLimitation As SharedLibrary.LimitationMetaData, ByRef ReturnLimitation As Limitations) As Boolean
		Dim bReturn As Boolean

		bReturn = MyBase.CalculateCustomLimitation(SourceMetaLimitation, ReturnLimitation)
		
		Return bReturn
	End Function
#End Region

#Region "CalculateLimitations"
	''' <summary>
	''' Calculate any pricing sensitive limitations on the Common.
	''' </summary>
	''' <param name="common">The Common object being limited.</param>
	Public Overrides Sub CalculateLimitations(ByVal common As WeltaRia.VSACommon)
		' The base limitations run first, then the custom checks in this order. The later
		' Windows(0) reads assume the common holds at least one window.
		MyBase.CalculateLimitations(common)
		ValidateCustomHeight(common)
		VerifyCustomFrameWidthCorrespondance(common)
		VerifyCustomFrameHeightCorrespondance(common)
		' An exception in the custom width check is swallowed so the checks after it still run.
		Try
			ValidateCustomWidth(common)
		Catch ex As Exception

		End Try

		ValidateCustomJambDepth(common)

		' These checks apply only to hinge doors.
		If IsThisAHingeDoor(common) Then
			BoringRestriction(common)
			ValidateStopper3backset(common)
			ValidateBrickmould(common)
			ValidateBackset(common)
			MultipointHandleNotInstalled(common)

			CustomHeightBoring(common)
			NoLockBoreVerification(common)
			WarnLevel40(common)
			WarnSillSmallerThanjamb(common)
			WarnPaintVent(common)
			WarnOutswingCapping(common)
			WarnProtrudingSill(common)
			WarnOutswingSillWiderThanjamb(common)
			WarnOutswingWarrantyAstragal(common)
			WarnIFCommercialSill(common)
			WarnMultipointCustomHeight(common)
			ValidateMastgerGrainSlabSelection(common)
			ValidateMasterGrainFrame_ForToplite(common)
			Try
				WarnGlassOffsetForCutSlab(common)
			Catch ex As Exception

			End Try
		End If

		WarnDimensionDiffers(common)
		ValidateSliderRequiredPanels(common)
		ValidateSliderTopliteInstallation(common)

		'=====================================================================================================
		'BVP-5/29/2014-'LE Passible ,Modifications related to completing the Non-Mulled Field Validations to the BVP Product
		'@1.1.1 version
		'*****Ticket No:01 - Start - Creating BVP 6 Changes video PPT*****
		If IsThisAHingeDoor(common) Then
			Try
				ValidateCamingAndHingeColors(common)
			Catch ex As Exception

			End Try

			ValidateSlabAndGMColor(common)


			' Cross-unit checks need at least two units. The first window is the reference, and
			' its visible questions decide which questions are compared across all units.
			If (common.Windows.Count > 1) Then
				' set a variable for the cheapest window in the common. Use for comparison against other questions
				Dim acwCheapestWindow As WeltaRia.Window = common.Windows(0)
				Dim llLevel As WeltaRia.LimitationLevels = LimitationLevels.Error
				ValidateDimensionSameAcrossAllWindows(common, "Door Call Width", llLevel, True)
				ValidateDimensionSameAcrossAllWindows(common, "Sidelite Call Width", llLevel, True)
				Dim qgtemp As QuestionGroup
				qgtemp = acwCheapestWindow.QuestionGroups(qgUNITTYPE)
				If Not qgtemp Is Nothing Then
					For Each q As Question In qgtemp.Questions
						' A question counts when it is visible on the window or its common logic
						' value is Visible.
						If q.Visible = True Or q.CommonLogicValue() = WeltaRia.CommonLogicValues.Visible Then
							' Slab material is compared only when the first window's direct set
							' sidelite option is STEEL SIDELITE.
							If q.BackendName = qSLABMATERIAL AndAlso GetAnswerBackendName(acwCheapestWindow, qgUNITTYPE, "Direct Set Sidelite Options") = "STEEL SIDELITE" Then
								ValidateQuestionSameAcrossAllWindows(common, qgUNITTYPE, q.BackendName, llLevel, True)
							ElseIf (q.BackendName = "Swing Orientation") Then
								ValidateQuestionSameAcrossAllWindows(common, qgUNITTYPE, q.BackendName, llLevel, True)
							ElseIf q.BackendName = "Direct Set Sidelite Options" Then
								ValidateQuestionSameAcrossAllWindows(common, qgUNITTYPE, q.BackendName, llLevel, True)
							End If
						End If
					Next
				End If

				qgtemp = acwCheapestWindow.QuestionGroups(qgFRAME)
				If Not qgtemp Is Nothing Then
					For Each q As Question In qgtemp.Questions
						If q.Visible = True Or q.CommonLogicValue() = WeltaRia.CommonLogicValues.Visible Then
							If q.BackendName = "Frame Material" Then
								ValidateQuestionSameAcrossAllWindows(common, qgFRAME, q.BackendName, llLevel, True)
							Else
								ValidateQuestionSameAcrossAllWindows(common, qgFRAME, q.BackendName, llLevel, False)
							End If
						End If
					Next
				End If
				'*****Ticket No:01 - End - Creating BVP 6 Changes video PPT*****
				ValidateHingesOnSidelite(common)
			End If

			'-    2/6/16 DE374
			'******************************
		Else
			' Non-hinge products compare frame questions across units only when the first window
			' is a slider.
			Dim acwCheapestWindow As WeltaRia.Window = common.Windows(0)
			If IsThisASliderDoor(acwCheapestWindow) = True Then
				Dim qgtemp As QuestionGroup
				Dim llLevel As WeltaRia.LimitationLevels = LimitationLevels.Error
				qgtemp = acwCheapestWindow.QuestionGroups(qgUNITTYPE)
				qgtemp = acwCheapestWindow.QuestionGroups(qgFRAME)
				If Not qgtemp Is Nothing Then
					For Each q As Question In qgtemp.Questions
						If q.Visible = True Or q.CommonLogicValue() = WeltaRia.CommonLogicValues.Visible Then
							If q.BackendName = "Frame Material" Then
								ValidateQuestionSameAcrossAllWindows(common, qgFRAME, q.BackendName, llLevel, True)
							Else
								ValidateQuestionSameAcrossAllWindows(common, qgFRAME, q.BackendName, llLevel, False)
							End If
						End If
					Next
				End If
				'-   2/6/16 DE374
				'*******************************
			End If
		End If

		ValidateTopliteTTWidths(common)
		ValidateSTDGlassTypeOnAllUnits_Main(common)
		ValidateGrillTypeOnAllunits_Main(common)
		ValidateValenciaOnToplites(common)
		ValidateSideliteTypeOnUnit(common)
		'* Start *** 'LE Passible ,Modifications related to completing the Non-Mulled Field Validations to the BVP Product
		'@1.1.1 version
		'*****Ticket No:03 - Start - Creating BVP 6 Changes video PPT*****
		If common.Windows.Count > 1 Then
			ValidatePanelQuestion(common, qDOORPANELGLASSCAMING, False)
			ValidatePanelQuestion(common, "Standard Glazing Type", False) 'Dev #1086
			ValidatePanelQuestion(common, qDOORPANELGLASSNOVATECH, False)
			ValidatePanelQuestion(common, qDOORPANELGLASSTRIMLITE, False)
			ValidatePanelQuestion(common, qDOORPANELGLASSSPECIALTY, False)
			'*****Ticket No:02 - Start - Consider additional sidelite --Creating BVP 6 Changes video PPT*****
			ValidatePanelQuestion(common, "Vitre-Art Glass Name", False)
			ValidatePanelQuestion(common, qDOORPANELGLASSVERRESELECT, False)
			ValidatePanelQuestion(common, "Energetic Glass", False)
			'*****Ticket No:02 - End - Consider additional sidelite --Creating BVP 6 Changes video PPT*****
			If DoesContainShapedGlass(common) = True Then
				ValidatePanelQuestion(common, "Glass Moulding", False)
			Else
				ValidatePanelQuestion(common, "Glass Moulding", True)
			End If
			ValidatePanelQuestion(common, "Sweep Included", False)
		End If
		'*****Ticket No:03 - End - Creating BVP 6 Changes video PPT*****

		Try

			' This copy must stay after every check that adds limitations, or those messages miss
			' the notes. Contains is a substring test, so a message already found anywhere in the
			' notes is skipped. For example, notes "A" with messages "B" and "A" become "A" &
			' vbCrLf & "B". An exception stops the copy, but messages already appended stay.
			For Each l As Limitations In common.LimitationErrors
				If Not common.PKNotes.Contains(l.Message) Then
					If common.PKNotes.Length > 0 Then
						common.PKNotes = common.PKNotes & vbCrLf & l.Message
					Else
						common.PKNotes = l.Message
					End If
				End If
			Next

		Catch ex As Exception

		End Try


		For Each oWindow As WeltaRia.Window In common.Windows
			' Runs after the notes copy above, so anything these slider checks add to
			' LimitationErrors is not copied into PKNotes on this pass. The test matches on the
			' product type's name text, not on the three slider types that IsThisASliderDoor
			' checks. Only a negative call width or height sends the window to the slider custom
			' size checks.
			If oWindow.ProductType.ToString().ToUpper().Contains("SLIDING") Then
				If Not oWindow.Dimensions.Item("Call Width") Is Nothing AndAlso oWindow.Dimensions.Item("Call Width").Value < 0 Then
					ValidateCustomWidthSliders(oWindow)
				End If

				If Not oWindow.Dimensions.Item("Call Height") Is Nothing AndAlso oWindow.Dimensions.Item("Call Height").Value < 0 Then
					ValidateCustomHeightSliders(oWindow)
				End If
			End If
		Next
	End Sub
#End Region

	''' <summary>
	''' Only the two, three and four panel slider types count.
	''' </summary>
	Private Function IsThisASliderDoor(ByVal SourceWindow As AWindow) As Boolean
		If (SourceWindow.ProductType = ProductTypes.Slider_2PNL Or SourceWindow.ProductType = ProductTypes.Slider_3PNL Or SourceWindow.ProductType = ProductTypes.Slider_4PNL) Then
			Return True
		End If
		Return False
	End Function

#End Region

End Class
