''' <summary>
''' Applies dimension rules for door, sidelite and window units on top of the inherited
''' NonCS_DimensionLogic, and most overrides run the base logic first. Filtering keeps short sides
''' at 6 or more, switches between the generic and the door or sidelite call widths, and derives
''' panel sizes, rough opening height and width, shipping volume and frame depth. These values are
''' written back onto the window, its windowset and the shared parent common object. Sync routines
''' use CalculateFrameBasedOnThickness for thickness adders and SynchWindowToFrameSize to share
''' sidelite widths and call heights across a windowset. BackupOfFrameWidth is captured in
''' BeforeWindowDimensionChangeLogic, can be replaced by the BayerDoor branch of
''' SyncCallSizeToFrameSize, and is read back by SynchWindowToFrameSize, so the order of those calls
''' matters.
''' </summary>
Public Class WindowDimensionLogic
	Inherits NonCS_DimensionLogic
#Region "Constans"
	' *************Constants*****************
	Const qgUNITTYPE As String = "Unit Type"
	''' <summary>
	''' Question name read by IsInternalOptionsEnabled; the doubled space is part of the lookup key
	''' and has to match the question exactly.
	''' </summary>
	Const qUNITINTERNALOPTIONS As String = "Show Additional Options  (Internal Only)"
	Const jambAdj_114 As Single = 5 / 8 + (1.0F / 16) ' 11/16 .6875 - NOT USED ON HINGED DOOR
	''' <summary>
	''' Jamb deduction used by both hinge door panel width calculators when the frame thickness
	''' answer contains 1 1/2.
	''' </summary>
	Const jambAdj_112 As Single = 15.0F / 16 ' 15/16 .9375 - NOT USED ON HINGED DOOR
	''' <summary>
	''' Jamb deduction used by both hinge door panel width calculators when the frame thickness
	''' answer contains 1 5/8.
	''' </summary>
	Const jambAdj_158 As Single = 1 + (1.0F / 8) ' 1 1/8  1.125 - NOT USED ON HINGED DOOR
	''' <summary>
	''' Post deduction in GetHingeDoor_DoorSlabPanelWidth: taken once per hinge post, twice for each
	''' panel after the first, and also used as the jamb deduction for 1 1/4 frames.
	''' </summary>
	Const postAdj As Single = 5 / 8 + (1.0F / 16) ' 11/16 .6875
	''' <summary>
	''' Deducted once as the reveal and once more per panel in GetHingeDoor_DoorSlabPanelWidth;
	''' GetHingeDoor_SidelitePanelWidth declares a local of the same name and value that hides this
	''' one.
	''' </summary>
	Const hingeAdj As Single = 1.0F / 8 ' 1/8 .125 - INSIDE HINGE ADJ
	Const revealAdj As Single = 1.0F / 8  ' 1/8 - .125


	''' <summary>
	''' Overall frame width recorded before a window dimension change and reused by
	''' SynchWindowToFrameSize, which resets the overall width to it when it is positive and
	''' different. It lives on the instance, so it carries over between calls until the next capture
	''' or until the BayerDoor branch of SyncCallSizeToFrameSize overwrites it.
	''' </summary>
	Private BackupOfFrameWidth As Single = 0
#End Region

#Region "Window Imposed Limits"
	''' <summary>
	''' Delegates to the base only when the group holds at least one window and none of its windows
	''' is a CallFrame; an empty group, or any CallFrame window, leaves the indicators unchanged.
	''' </summary>
	Public Overrides Sub SetVisualIndicators(ByVal oAWindowGroup As AWindowGroup)
		Dim mabyeemptyNotallowedDisplay As Boolean = False
		Dim removeSectionHeader As Boolean = False
		For Each ows As Windowset In oAWindowGroup.WindowSets
			For Each ow As Window In ows.Windows
				' Set for any window at all, so it only records that the group is not empty.
				mabyeemptyNotallowedDisplay = True
				If ow.ProductType = ProductTypes.CallFrame Then
					removeSectionHeader = True
				End If
			Next
		Next
		If mabyeemptyNotallowedDisplay AndAlso removeSectionHeader = False Then
			MyBase.SetVisualIndicators(oAWindowGroup)
		End If
	End Sub
	''' <summary>
	''' Per-window filtering pass. It clamps the short side, resets availability, runs the base
	''' filtering, and then applies product-specific visibility, panel sizes, rough opening height
	''' and width (stored on the parent common), shipping volume, and frame depth in ExtraFields(7).
	''' Most later blocks sit in their own Try with an empty Catch, so a missing dimension or
	''' question ends only that block and the following blocks still run.
	''' </summary>
	Public Overrides Sub StandardWindowDimensionFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)
		If Not (SourceWindow.Dimensions("Frame Short Side") Is Nothing) Then
			If SourceWindow.Dimensions("Frame Short Side").Visible Then
				' -1 marks an unset value and is exempt from the 6 minimum. For example, 4 becomes
				' 6 while -1 is left as it is.
				If SourceWindow.Dimensions("Frame Short Side").Value <> -1 AndAlso SourceWindow.Dimensions("Frame Short Side").Value < 6 Then
					SourceWindow.Dimensions("Frame Short Side").Value = 6
					If Not (SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side") Is Nothing) Then
						' The overall short side is only copied for a single-window set, where it
						' can only describe that one window.
						If SourceWindow.ParentWindowset.Windows.Count = 1 Then
							SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side").Value = 6
						End If
					End If
					SourceWindow.Dimensions("Frame Short Side").Value = 6
				End If
			End If
		End If

		' Every dimension is first reset to standard availability with False; for arch tops the
		' ArchTopAbovePlane case below re-applies it to Frame Head Length with True after the base
		' filtering has run.
		For Each currentDimension As Dimension In SourceWindow.Dimensions
			SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, currentDimension, False)
		Next

		'calls the default common filtering logic
		MyBase.StandardWindowDimensionFiltering(SourceWindowset, SourceWindow)

		Select Case SourceWindow.Shape
			Case WindowTypes.ArchTopAbovePlane
				SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions("Frame Head Length"), True)
		End Select
		' In triplex configurations the generic Call Width is hidden in favour of Door Call Width
		' for door types or Sidelite Call Width for transom and sidelite types. Call Height is
		' shown but common-locked.
		If SourceWindow.ProductConfiguration = ProductConfigurations.TriplexFixed Or SourceWindow.ProductConfiguration = ProductConfigurations.TriplexCenterCasement Then
			'set the visibility of the door call height dimension
			Select Case SourceWindow.ProductType
				Case ProductTypes.GlassBifoldPatioDoor, ProductTypes.ScreenSwingPatioDoor, ProductTypes.HingedDoor, ProductTypes.ScreenBifoldPatioDoor, ProductTypes.MultiSlidingDoor, ProductTypes.MultiFoldDoor
					If Not (SourceWindow.Dimensions("Door Call Width") Is Nothing) Then
						SourceWindow.Dimensions("Door Call Width").Visible = True
						SourceWindow.Dimensions("Door Call Width").CommonLogicValue = CommonLogicValues.Visible
						SourceWindow.Dimensions("Door Call Width").Locked = False

						SourceWindow.Dimensions("Call Width").Visible = False
						SourceWindow.Dimensions("Call Width").CommonLogicValue = CommonLogicValues.NotVisible

						' Runs after Call Width has been filtered, because the specific dimension
						' copies exactly which of Call Width's answers are currently visible.
						SetCallDoorSideliteCallWidthAnswerVisibility(SourceWindow.Dimensions("Door Call Width"), SourceWindow.Dimensions("Call Width"))

						SourceWindow.Dimensions("Call Height").Visible = True
						SourceWindow.Dimensions("Call Height").CommonLocked = CommonLock.Locked

					End If
				Case ProductTypes.Transom, ProductTypes.FlushTransom, ProductTypes.Sidelite
					If Not (SourceWindow.Dimensions("Sidelite Call Width") Is Nothing) Then
						SourceWindow.Dimensions("Sidelite Call Width").Visible = True
						SourceWindow.Dimensions("Sidelite Call Width").CommonLogicValue = CommonLogicValues.Visible
						SourceWindow.Dimensions("Sidelite Call Width").Locked = False

						SourceWindow.Dimensions("Call Width").Visible = False
						SourceWindow.Dimensions("Call Width").CommonLogicValue = CommonLogicValues.NotVisible

						SetCallDoorSideliteCallWidthAnswerVisibility(SourceWindow.Dimensions("Sidelite Call Width"), SourceWindow.Dimensions("Call Width"))

						SourceWindow.Dimensions("Call Height").Visible = True
						SourceWindow.Dimensions("Call Height").CommonLocked = CommonLock.Locked

					End If
				' Other product types keep whatever visibility the base filtering produced.
				Case Else 'Make sure other product are good
			End Select
		Else
			'set the visibility of the door call height dimension
			If Not (SourceWindow.Dimensions("Door Call Width") Is Nothing) Then
				' Outside triplex configurations both specific call widths are hidden, so only the
				' base Call Width remains for selection.
				SourceWindow.Dimensions("Door Call Width").Visible = False
			End If

			'set the visibility of the door call height dimension
			If Not (SourceWindow.Dimensions("Sidelite Call Width") Is Nothing) Then
				SourceWindow.Dimensions("Sidelite Call Width").Visible = False
			End If
		End If

		' sidelite width
		If Not IsDev() Then
			' Unless IsDev reports the test configuration, the 16.75 answer is hidden from both
			' width lists of a sidelite. In the test configuration it stays selectable.
			If SourceWindow.ProductType = ProductTypes.Sidelite Then
				If Not (SourceWindow.Dimensions("Sidelite Call Width") Is Nothing) Then
					For Each ow As Answer In SourceWindow.Dimensions("Sidelite Call Width").Answers
						If ow.FloatValue = 16.75 Then
							ow.Visible = False
						End If
					Next
				End If
				If Not (SourceWindow.Dimensions("Call Width") Is Nothing) Then
					For Each ow As Answer In SourceWindow.Dimensions("Call Width").Answers
						If ow.FloatValue = 16.75 Then
							ow.Visible = False
						End If
					Next
				End If
			End If
		End If

		' Series 20 skips the panel height and panel width calculation entirely.
		If SourceWindow.SeriesID <> 20 Then
			Try
				' If Panel Height does not exist, the Visible assignment below throws and the
				' empty Catch skips the rest of this block, including the Undefined handling.
				If Not (SourceWindow.Dimensions("Panel Height") Is Nothing) Then
					SourceWindow.Dimensions("Panel Height").Value = GetRealSlabHeight(SourceWindow)
				End If
				SourceWindow.Dimensions("Panel Height").Visible = True
				SourceWindow.Dimensions("Panel Height").Locked = True

				' An Undefined product type, which Istoplitepresent treats as a toplite, still
				' receives a computed value but is hidden.
				If SourceWindow.ProductType = ProductTypes.Undefined Then
					SourceWindow.Dimensions("Panel Height").Visible = False
				End If

			Catch Ex As Exception

			End Try
			' Slider-style types, plus Undefined, take their panel width from
			' GetDoorSlabPanelWidth over the whole parent common. All other types use the hinge
			' door calculators below.
			If SourceWindow.ProductType = ProductTypes.SlidingDoor OrElse SourceWindow.ProductType = ProductTypes.BayerDoor OrElse SourceWindow.ProductType = ProductTypes.GlassSwingPatioDoor OrElse SourceWindow.ProductType = ProductTypes.SecurityDoor OrElse SourceWindow.ProductType = ProductTypes.Undefined Then

				Try
					If Not (SourceWindow.Dimensions("Panel Width") Is Nothing) Then
						SourceWindow.Dimensions("Panel Width").Value = GetDoorSlabPanelWidth(SourceWindow.ParentCommon)
					End If
					SourceWindow.Dimensions("Panel Width").Visible = True
					SourceWindow.Dimensions("Panel Width").Locked = True

					If SourceWindow.ProductType = ProductTypes.Undefined Then
						SourceWindow.Dimensions("Panel Width").Visible = False
					End If

				Catch Ex As Exception
				End Try
			Else
				' Sidelites get the sidelite calculation and other defined types get the door slab
				' calculation; an Undefined window gets no new value here but is still shown,
				' locked and then hidden.
				If SourceWindow.ProductType = ProductTypes.Sidelite Then

					If Not (SourceWindow.Dimensions("Panel Width") Is Nothing) Then
						SourceWindow.Dimensions("Panel Width").Value = GetHingeDoor_SidelitePanelWidth(SourceWindow.ParentCommon)
					End If

				ElseIf Not (SourceWindow.Dimensions("Panel Width") Is Nothing) AndAlso SourceWindow.ProductType <> ProductTypes.Undefined Then 'Slab

					SourceWindow.Dimensions("Panel Width").Value = GetHingeDoor_DoorSlabPanelWidth(SourceWindow.ParentCommon)
				End If

				If Not (SourceWindow.Dimensions("Panel Width") Is Nothing) Then
					SourceWindow.Dimensions("Panel Width").Visible = True
					SourceWindow.Dimensions("Panel Width").Locked = True

					If SourceWindow.ProductType = ProductTypes.Undefined Then
						SourceWindow.Dimensions("Panel Width").Visible = False
					End If
				End If
			End If
		End If

		' Bifold doors relabel Frame as Slab and copy frame width and height into hidden panel
		' dimensions, replacing the panel values computed above. Because "Frame" is replaced only
		' once, later passes leave the label as it is.
		If SourceWindow.ProductType = ProductTypes.BifoldDoor Then
			If Not (SourceWindow.Dimensions("Frame Width") Is Nothing) Then
				SourceWindow.Dimensions("Frame Width").DisplayName = SourceWindow.Dimensions("Frame Width").DisplayName.Replace("Frame", "Slab")
			End If
			If Not (SourceWindow.Dimensions("Frame Height") Is Nothing) Then
				SourceWindow.Dimensions("Frame Height").DisplayName = SourceWindow.Dimensions("Frame Height").DisplayName.Replace("Frame", "Slab")
			End If
			If Not (SourceWindow.Dimensions("Panel Width") Is Nothing) Then
				SourceWindow.Dimensions("Panel Width").Visible = False
				SourceWindow.Dimensions("Panel Width").Value = SourceWindow.Dimensions("Frame Width").Value
			End If
			If Not (SourceWindow.Dimensions("Panel Height") Is Nothing) Then
				SourceWindow.Dimensions("Panel Height").Visible = False
				SourceWindow.Dimensions("Panel Height").Value = SourceWindow.Dimensions("Frame Height").Value
			End If
		End If

		' ************************************RO Height************************************
		Try
			' Rough opening height is the largest EndY of any window in any windowset of the
			' parent common, plus an allowance that depends on the brickmould answer and the
			' swing.
			If Not (SourceWindow Is Nothing) Then
				'' objects
				Dim oQGFrame As QuestionGroup = SourceWindow.QuestionGroups("Frame")
				' If the Frame group is missing, this throws and the whole rough opening height
				' block is skipped.
				Dim oQuestion As Question = oQGFrame.Questions("Brickmould or Nail Fin")
				Dim oQGUnittype As QuestionGroup = SourceWindow.QuestionGroups(qgUNITTYPE)

				' Starting at 0 means a common with no windows gives a rough opening height equal
				' to the allowance alone.
				Dim ROHeight As Single = 0

				' Get highest Y
				If Not (SourceWindow Is Nothing) Then
					If Not (SourceWindow.ParentCommon Is Nothing) Then
						If Not (SourceWindow.ParentCommon.WindowSets Is Nothing) Then
							For Each oWindowSet As Windowset In SourceWindow.ParentCommon.WindowSets
								If Not (oWindowSet.Windows Is Nothing) Then
									For Each oWindow As Window In oWindowSet.Windows
										If oWindow.EndY > ROHeight Then
											ROHeight = oWindow.EndY
										End If
									Next
								End If
							Next
						End If
					End If
				End If

				' The allowance applies only when the brickmould answer is something other than
				' None, Unanswered or Nail Fin Only.
				If oQuestion.CurrentAnswerBackendName <> "None" And oQuestion.CurrentAnswerBackendName <> "Unanswered" And oQuestion.CurrentAnswerBackendName <> "Nail Fin Only" Then
					Dim swingOrientation As String = CSSharedFunctions.GetAnswerBackendName(CType(SourceWindow, Window), qgUNITTYPE, "Swing Orientation")

					' INSWING, or any toplite in the common, adds 3/4; OUTSWING adds 1 1/4; any
					' other orientation adds nothing. For example, a highest EndY of 80 with an
					' inswing gives 80.75.
					If swingOrientation = "INSWING" Or Istoplitepresent(CType(SourceWindow, Window)) Then
						ROHeight += 3 / 4

					ElseIf swingOrientation = "OUTSWING" Then
						ROHeight += 1 + 1 / 4
					End If
				End If

				If Not (SourceWindow Is Nothing) Then
					If Not (SourceWindow.ParentCommon Is Nothing) Then
						' Stored on the parent common because the shipping volume block below
						' multiplies ROHeight and ROWidth read from there.
						SourceWindow.ParentCommon.ROHeight = ROHeight
					End If
				End If

				' The computed opening height is written to a hidden, locked dimension so it is
				' carried with the window but not edited directly.
				SourceWindow.Dimensions("Opening Height").Value = ROHeight
				SourceWindow.Dimensions("Opening Height").Visible = False
				SourceWindow.Dimensions("Opening Height").Locked = True
			End If

		Catch Ex As Exception

		End Try

		Try
			Dim effDate As DateTime = Now
			Try
				effDate = DataAccess.EffectiveOrCurrentDate
			Catch ex As Exception
			End Try

			Dim visibleOrNOt As Boolean = False
			' For these two door types the 95.375 call height answer is hidden, except in series
			' 2, 4, 5, 6 and 19, whose empty cases keep it.
			If SourceWindow.ProductType = ProductTypes.BayerDoor Or SourceWindow.ProductType = ProductTypes.GlassSwingPatioDoor Then
				If Not (SourceWindow.Dimensions("Call Height") Is Nothing) AndAlso Not (SourceWindow.Dimensions("Call Height").Answers Is Nothing) Then
					For Each oAnswer As Answer In SourceWindow.Dimensions("Call Height").Answers
						Select Case SourceWindow.SeriesID
							Case 4
							Case 2, 5, 6, 19
							Case Else 'Make sure other product are good
								If oAnswer.FloatValue = 95.375 Then
									oAnswer.Visible = False
								End If
						End Select
					Next
				End If
			End If

			Select Case SourceWindow.ProductType
				Case ProductTypes.BayerDoor, ProductTypes.GlassSwingPatioDoor
					' A negative call height means no standard call height is in use, so the typed
					' Frame Height is capped by a per-series maximum instead.
					If SourceWindow.Dimensions("Call Height").Value < 0 Then
						Dim sillHeight As Single = 0
						Dim sillType As String = CSSharedFunctions.GetAnswerBackendName(CType(SourceWindow, Window), "Frame", "Sill Type").ToUpper
						' An All PVC Sill adds 5/16 to the cap for every series except 21 to 24.
						If sillType = "ALL PVC SILL" Then


							Select Case SourceWindow.SeriesID
								Case 21, 22, 23, 24 ' no doubt

								Case Else
									sillHeight = (5 / 16.0F)

							End Select

						End If
						If Not (SourceWindow.Dimensions("Frame Height") Is Nothing) Then
							If SourceWindow.Dimensions("Frame Height").Visible = True Then
								' 99 works as a marker for "no cap"; series that are not listed
								' keep it and are never clamped. For example, series 1 caps at
								' 83.5 with internal options and 81.5 without; series 2 with a PVC
								' sill caps at 95.6875.
								Dim dimensionMaxValue As Single = 99.0F
								Select Case SourceWindow.SeriesID
									Case 1
										If IsInternalOptionsEnabled(SourceWindow) Then
											dimensionMaxValue = 95.375 - 1.875 - 10.0F
										Else
											dimensionMaxValue = 95.375 - 1.875 - 12.0F
										End If
									Case 18
										dimensionMaxValue = 95.1875
									Case 19
										dimensionMaxValue = 95.375 + sillHeight
									Case 2
										dimensionMaxValue = 95.375 + sillHeight
									Case 5
										dimensionMaxValue = 95.375 + sillHeight
									Case 6
										dimensionMaxValue = 95.375 + sillHeight
									Case 4
										dimensionMaxValue = 95.375 + sillHeight
									Case 21, 22, 23, 24

										dimensionMaxValue = 95.6875
								End Select
								' The clamp only ever lowers Frame Height; values below the cap
								' are left alone.
								If dimensionMaxValue <> 99.0F AndAlso SourceWindow.Dimensions("Frame Height").Value > dimensionMaxValue Then
									SourceWindow.Dimensions("Frame Height").Value = dimensionMaxValue
								End If
							End If
						End If
					End If
				' Sliding doors follow the same rule, except that series 18 caps at 95.375 + 5/8 =
				' 96.
				Case ProductTypes.SlidingDoor
					If SourceWindow.Dimensions("Call Height").Value < 0 Then
						Dim sillHeight As Single = 0
						Dim sillType As String = CSSharedFunctions.GetAnswerBackendName(CType(SourceWindow, Window), "Frame", "Sill Type").ToUpper
						If sillType = "ALL PVC SILL" Then

							Select Case SourceWindow.SeriesID
								Case 21, 22, 23, 24 ' no doubt
								Case Else
									sillHeight = (5 / 16.0F)

							End Select

						End If
						If Not (SourceWindow.Dimensions("Frame Height") Is Nothing) Then
							If SourceWindow.Dimensions("Frame Height").Visible = True Then
								Dim dimensionMaxValue As Single = 99.0F
								Select Case SourceWindow.SeriesID
									Case 1
										If IsInternalOptionsEnabled(SourceWindow) Then
											dimensionMaxValue = 95.375 - 1.875 - 10.0F
										Else
											dimensionMaxValue = 95.375 - 1.875 - 12.0F
										End If
									Case 2
										dimensionMaxValue = 95.375 + sillHeight
									Case 19
										dimensionMaxValue = 95.375 + sillHeight
									Case 18
										dimensionMaxValue = 95.375 + 5 / 8.0F
									Case 5
										dimensionMaxValue = 95.375 + sillHeight
									Case 6
										dimensionMaxValue = 95.375 + sillHeight
									Case 4
										dimensionMaxValue = 95.375 + sillHeight
									Case 21, 22, 23, 24

										dimensionMaxValue = 95.6875
								End Select
								If dimensionMaxValue <> 99.0F AndAlso SourceWindow.Dimensions("Frame Height").Value > dimensionMaxValue Then
									SourceWindow.Dimensions("Frame Height").Value = dimensionMaxValue
								End If
							End If
						End If
					End If
				' An Undefined unit whose Operation / Venting answer contains TRANSOM gets a 6
				' minimum on Frame Height, Frame Width and Frame Short Side, with -1 again exempt.
				Case ProductTypes.Undefined
					Dim exceptions As Boolean = False

					If Not (SourceWindow.QuestionGroups(qgUNITTYPE) Is Nothing) _
					  AndAlso Not (SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") Is Nothing) _
					  AndAlso Not (SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswer Is Nothing) Then

						If SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswer.BackendName.ToUpper.Contains("TRANSOM") Then
							exceptions = True
						End If
					End If


					If exceptions Then
						If Not (SourceWindow.Dimensions("Frame Height") Is Nothing) Then
							If SourceWindow.Dimensions("Frame Height").Value <> -1.0F AndAlso SourceWindow.Dimensions("Frame Height").Value < 6 Then
								SourceWindow.Dimensions("Frame Height").Value = 6.0F
							End If
						End If
						If Not (SourceWindow.Dimensions("Frame Width") Is Nothing) Then
							If SourceWindow.Dimensions("Frame Width").Value <> -1.0F AndAlso SourceWindow.Dimensions("Frame Width").Value < 6 Then
								SourceWindow.Dimensions("Frame Width").Value = 6
								If Not (SourceWindow.ParentWindowset.Dimensions("Overall Frame Width") Is Nothing) Then
									If SourceWindow.ParentWindowset.Windows.Count = 1 Then
										SourceWindow.ParentWindowset.Dimensions("Overall Frame Width").Value = 6
									End If
								End If
							End If
						End If
						If Not (SourceWindow.Dimensions("Frame Short Side") Is Nothing) Then
							If SourceWindow.Dimensions("Frame Short Side").Visible Then
								If SourceWindow.Dimensions("Frame Short Side").Value <> -1 AndAlso SourceWindow.Dimensions("Frame Short Side").Value < 6 Then
									SourceWindow.Dimensions("Frame Short Side").Value = 6
									If Not (SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side") Is Nothing) Then
										' Unlike the clamp at the top of this method, the overall
										' short side here is only updated when it is visible.
										If SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side").Visible Then
											If SourceWindow.ParentWindowset.Windows.Count = 1 Then
												SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side").Value = 6
											End If
										End If
									End If
									SourceWindow.Dimensions("Frame Short Side").Value = 6

								End If
							End If
						End If
					End If
			End Select
		Catch ex As Exception
		End Try

		Try
			' ************************************RO Width************************************
			If Not (SourceWindow Is Nothing) Then
				'' objects
				Dim oQGFrame As QuestionGroup = SourceWindow.QuestionGroups("Frame")
				Dim oQuestion As Question = oQGFrame.Questions("Brickmould or Nail Fin")
				Dim oQGUnittype As QuestionGroup = SourceWindow.QuestionGroups(qgUNITTYPE)

				' Rough opening width mirrors the height block: the largest EndX in the common
				' plus a brickmould and swing allowance, stored on the parent common and in a
				' hidden, locked Opening Width.
				Dim ROWidth As Single = 0

				' Get highest X
				If Not (SourceWindow Is Nothing) Then
					If Not (SourceWindow.ParentCommon Is Nothing) Then
						If Not (SourceWindow.ParentCommon.WindowSets Is Nothing) Then
							For Each oWindowSet As Windowset In SourceWindow.ParentCommon.WindowSets
								For Each oWindow As Window In oWindowSet.Windows
									If oWindow.EndX > ROWidth Then
										ROWidth = oWindow.EndX
									End If
								Next
							Next
						End If
					End If
				End If

				If oQuestion.CurrentAnswerBackendName <> "None" And oQuestion.CurrentAnswerBackendName <> "Unanswered" And oQuestion.CurrentAnswerBackendName <> "Nail Fin Only" Then
					Dim swingOrientation As String = CSSharedFunctions.GetAnswerBackendName(CType(SourceWindow, Window), qgUNITTYPE, "Swing Orientation")

					If swingOrientation = "INSWING" Or Istoplitepresent(CType(SourceWindow, Window)) Then
						' Inswing or a toplite adds 1 1/2 and outswing adds 2 1/8. For example, a
						' largest EndX of 36 with an outswing gives 38.125.
						ROWidth += 1 + (1 / 2.0F)

					ElseIf swingOrientation = "OUTSWING" Then
						ROWidth += 2 + (1 / 8.0F)
					End If
				End If

				If Not (SourceWindow Is Nothing) Then
					If Not (SourceWindow.ParentCommon Is Nothing) Then
						SourceWindow.ParentCommon.ROWidth = ROWidth
					End If
				End If

				SourceWindow.Dimensions("Opening Width").Value = ROWidth
				SourceWindow.Dimensions("Opening Width").Visible = False
				SourceWindow.Dimensions("Opening Width").Locked = True
			End If

		Catch Ex As Exception

		End Try

		' ************************************ShippingVolume************************************
		Try
			If Not (SourceWindow Is Nothing) Then
				If Not (SourceWindow.ParentCommon Is Nothing) Then

					' Rough opening height times width times frame depth, divided by 1728,
					' converts cubic inches to cubic feet. For example, 82 × 38 × 6 / 1728 ≈
					' 10.82. It relies on the two blocks above having set ROHeight and ROWidth
					' during this same pass.
					SourceWindow.ParentCommon.ShippingVolume = SourceWindow.ParentCommon.ROHeight * SourceWindow.ParentCommon.ROWidth * GetFrameDepth(SourceWindow) / 1728.0F
				End If
			End If
		Catch Ex As Exception
		End Try

		Try
			If Not (SourceWindow Is Nothing) Then
				If Not (SourceWindow.ParentCommon Is Nothing) Then
					If Not (SourceWindow.ParentCommon.ExtraFields Is Nothing) AndAlso SourceWindow.ParentCommon.ExtraFields.Count > 0 Then
						' Slot 7 of the extra fields receives the frame depth as text. The method
						' only checks that the list is not empty before indexing it, and any
						' exception is absorbed by the empty Catch.
						If Not (SourceWindow.ParentCommon.ExtraFields(7) Is Nothing) Then
							SourceWindow.ParentCommon.ExtraFields(7).Value = GetFrameDepth(SourceWindow).ToString()
						End If
					End If
				End If
			End If
		Catch ex As Exception
		End Try

	End Sub

	''' <summary>
	''' Returns True when the application configuration exists and its connection string,
	''' upper-cased, contains a fixed test marker. A failed cast or a missing value yields False.
	''' </summary>
	Private Function IsDev() As Boolean
		Dim blReturn As Boolean = False

		Try
			If Not (Me.ParadigmPlusAppConfig Is Nothing) AndAlso _
			   CType(Me.ParadigmPlusAppConfig, Global.WeltaRia.ParadigmPlusAppConfig).CenterpointConnectionString.ToUpper.Contains("WTSTEST") Then
				Return True
			End If
		Catch ex As Exception

		End Try

		Return blReturn
	End Function

	''' <summary>
	''' Compares the client's integration ID with the argument, ignoring case and spaces. It returns
	''' False when clientInfo is Nothing or the ID is empty.
	''' </summary>
	Private Function IsClientID(ByVal ClientId As String) As Boolean
		Dim result As Boolean = False

		Dim ls_strClientID As String = ""

		If Not (clientInfo Is Nothing) Then
			Dim workstring As String = clientInfo.IntegrationID.ToString

			If Len(workstring) > 0 Then
				If workstring.ToUpper.Replace(" ", "") = ClientId.ToUpper.Replace(" ", "") Then
					result = True
				End If
			End If
		End If
		Return result
	End Function

	''' <summary>
	''' Frame depth is the larger of jamb depth and sill depth. Jamb depth is the custom overall
	''' width if that question is visible, otherwise the Jamb Width answer, plus 1.25 for a
	''' brickmould. Any exception returns 0, because FrameDepth is only assigned at the end. For
	''' example, a 4.5 jamb with brickmould (5.75) against a 5.5 sill gives 5.75.
	''' </summary>
	Public Function GetFrameDepth(ByVal Window As Window) As Single
		Dim FrameDepth As Single = 0

		Try
			Dim oQGFrame As QuestionGroup = Window.QuestionGroups("Frame")

			Dim oQCustomJambWidth As Question = oQGFrame.Questions("Custom Jamb Overall Width")
			Dim oQJambWidth As Question = oQGFrame.Questions("Jamb Width")
			Dim oQMouldNailFin As Question = oQGFrame.Questions("Brickmould or Nail Fin")
			Dim oQSillDepth As Question = oQGFrame.Questions("Sill Depth")
			Dim oQHandicappedSillDepth As Question = oQGFrame.Questions("Handicapped Sill Depth")

			Dim JambDepth As Single = 0.0
			Dim SillDepth As Single = 0.0

			If oQCustomJambWidth.Visible Then
				JambDepth = oQCustomJambWidth.CurrentFloatValue
			Else
				JambDepth = oQJambWidth.CurrentAnswer.FloatValue
			End If

			If oQMouldNailFin.CurrentAnswerBackendName <> "None" And oQMouldNailFin.CurrentAnswerBackendName <> "Unanswered" And oQMouldNailFin.CurrentAnswerBackendName <> "Nail Fin Only" Then
				JambDepth += 1.25
			End If

			' When there is no Handicapped Sill Depth question, sill depth stays 0 and the jamb
			' depth always wins.
			If Not (oQHandicappedSillDepth Is Nothing) Then
				If oQHandicappedSillDepth.Visible Then
					SillDepth = oQHandicappedSillDepth.CurrentAnswer.FloatValue
				Else
					SillDepth = oQSillDepth.CurrentAnswer.FloatValue
				End If
			End If


			If JambDepth > SillDepth Then
				FrameDepth = JambDepth
			Else
				FrameDepth = SillDepth
			End If
		Catch ex As Exception
		End Try

		Return FrameDepth
	End Function

	''' <summary>
	''' Reports whether any window in any windowset of the parent common has an Undefined product
	''' type. The rough opening blocks treat such a window like an inswing when adding their
	''' allowance. Null parents or any exception give False.
	''' </summary>
	Public Function Istoplitepresent(ByVal SourceWindow As Window) As Boolean


		Try
			If Not (SourceWindow Is Nothing) Then
				If Not (SourceWindow.ParentCommon Is Nothing) Then
					If Not (SourceWindow.ParentCommon.WindowSets Is Nothing) Then
						For Each oWindowSet As Windowset In SourceWindow.ParentCommon.WindowSets
							For Each oWindow As Window In oWindowSet.Windows
								If oWindow.ProductType = ProductTypes.Undefined Then
									Return True
								End If
							Next
						Next
					End If
				End If
			End If
		Catch ex As Exception
		End Try

		Return False
	End Function

	''' <summary>
	''' Windowset-level pass: after the base filtering, a visible overall short side below 6 is
	''' raised to 6 and pushed down to every window's short side. Unlike the window-level clamp, an
	''' overall value of -1 is raised as well.
	''' </summary>
	Public Overrides Sub StandardWindowsetDimensionFiltering(ByVal SourceWindowset As AWindowset)
		MyBase.StandardWindowsetDimensionFiltering(SourceWindowset)

		'this implementation checks all of the windows in the windowset and turns on the over short side
		'dimension if possible and needed.
		If Not (SourceWindowset Is Nothing) Then
			If SourceWindowset.Dimensions("Overall Frame Short Side") IsNot Nothing Then
				If SourceWindowset.Dimensions("Overall Frame Short Side").Visible Then
					If SourceWindowset.Dimensions("Overall Frame Short Side").Value < 6 Then
						SourceWindowset.Dimensions("Overall Frame Short Side").Value = 6
						For Each setWindow As Window In SourceWindowset.Windows
							If setWindow.Dimensions("Frame Short Side") IsNot Nothing Then
								If setWindow.Dimensions("Frame Short Side").Value < 6 Then
									setWindow.Dimensions("Frame Short Side").Value = 6
								End If
							End If
						Next
					End If
				End If
			End If
		End If

		' Arch top sets re-enable Overall Frame Head Length after the base has set standard
		' availability.
		Select Case SourceWindowset.Shape
			Case WindowTypes.ArchTopAbovePlane
				SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, IsWindowsetMeasuringByTipToTip(SourceWindowset), SourceWindowset.Dimensions("Overall Frame Head Length"), True)
		End Select
	End Sub

	''' <summary>
	''' Applies the short-side minimum before the change, then records the parent's overall frame
	''' width in BackupOfFrameWidth. SynchWindowToFrameSize later uses it to put the overall width
	''' back.
	''' </summary>
	Public Overrides Sub BeforeWindowDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow)
		MyBase.BeforeWindowDimensionChangeLogic(NewDimension, OldDimension, window)
		If Not (window.Dimensions("Frame Short Side") Is Nothing) Then
			If window.Dimensions("Frame Short Side").Visible Then
				If window.Dimensions("Frame Short Side").Value <> -1 AndAlso window.Dimensions("Frame Short Side").Value < 6 Then
					window.Dimensions("Frame Short Side").Value = 6
					If Not (window.ParentWindowset.Dimensions("Overall Frame Short Side") Is Nothing) Then
						If window.ParentWindowset.Windows.Count = 1 Then
							window.ParentWindowset.Dimensions("Overall Frame Short Side").Value = 6
						End If
					End If
					window.Dimensions("Frame Short Side").Value = 6
				End If
			End If
		End If

		If Not (window.ParentWindowset Is Nothing) AndAlso Not (window.ParentWindowset.Dimensions("Overall Frame Width") Is Nothing) Then

			BackupOfFrameWidth = window.ParentWindowset.Dimensions("Overall Frame Width").Value
		End If
	End Sub

	''' <summary>
	''' In triplex configurations, a new answer on Door Call Width or Sidelite Call Width selects
	''' the Call Width answer with the same backend name and records it as a user change. The window
	''' width is then set from that answer when it is positive. If no answer with that name exists,
	''' nothing changes.
	''' </summary>
	Public Overrides Sub AfterWindowDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow)
		MyBase.AfterWindowDimensionChangeLogic(NewDimension, OldDimension, window)
		If window.ProductConfiguration = ProductConfigurations.TriplexFixed Or window.ProductConfiguration = ProductConfigurations.TriplexCenterCasement Then
			'set the visibility of the door call height dimension
			Select Case window.ProductType
				Case ProductTypes.GlassBifoldPatioDoor, ProductTypes.ScreenSwingPatioDoor, ProductTypes.HingedDoor, ProductTypes.ScreenBifoldPatioDoor, ProductTypes.MultiSlidingDoor, ProductTypes.MultiFoldDoor
					If NewDimension.BackendName = "Door Call Width" Then
						If Not (window.Dimensions("Call Width").Answers(NewDimension.CurrentAnswer.BackendName) Is Nothing) Then
							window.Dimensions("Call Width").CurrentAnswer = window.Dimensions("Call Width").Answers(NewDimension.CurrentAnswer.BackendName)
							window.TrackDimensionChange(window.Dimensions("Call Width"), window.Dimensions("Call Width").CurrentAnswer, AnsweredBy.User)
							If window.Dimensions("Call Width").Value > 0 Then
								window.Width = window.Dimensions("Call Width").Value
							End If
						End If
					End If
				Case ProductTypes.Transom, ProductTypes.FlushTransom, ProductTypes.Sidelite
					If NewDimension.BackendName = "Sidelite Call Width" Then
						If Not (window.Dimensions("Call Width").Answers(NewDimension.CurrentAnswer.BackendName) Is Nothing) Then
							window.Dimensions("Call Width").CurrentAnswer = window.Dimensions("Call Width").Answers(NewDimension.CurrentAnswer.BackendName)
							window.TrackDimensionChange(window.Dimensions("Call Width"), window.Dimensions("Call Width").CurrentAnswer, AnsweredBy.User)
							If window.Dimensions("Call Width").Value > 0 Then
								window.Width = window.Dimensions("Call Width").Value
							End If
						End If
					End If
				Case Else 'Make sure other product are good
			End Select

		End If
	End Sub
#End Region

#Region "Window Fill Windows"
	Public Overrides Sub BeforeWindowSetFillWindows(ByVal windowset As AWindowset)
		Try
			' Exceptions from the base fill are swallowed, so the conversion and clamping below
			' still run.
			MyBase.BeforeWindowSetFillWindows(windowset)

		Catch ex As Exception
		End Try

		'' Change transom types to sidelite
		For Each ow As Window In windowset.Windows
			' Every Transom and FlushTransom becomes a Sidelite before anything else, so later
			' sidelite counting and sidelite width sharing include them.
			Select Case ow.ProductType
				Case ProductTypes.Transom, ProductTypes.FlushTransom
					ow.ProductType = ProductTypes.Sidelite
			End Select
		Next


		''***** Change Call Width ************ 
		For Each ow As Window In windowset.Windows
			' Rebuilds the call width and call height answer labels for slider-type windows; other
			' types are left untouched.
			AppendSizeValuetoCallSize(ow)
		Next


		If Not (windowset Is Nothing) Then
			If windowset.Dimensions("Overall Frame Short Side") IsNot Nothing Then
				If windowset.Dimensions("Overall Frame Short Side").Visible Then
					' Same overall short-side minimum as StandardWindowsetDimensionFiltering,
					' applied again after the fill.
					If windowset.Dimensions("Overall Frame Short Side").Value < 6 Then
						windowset.Dimensions("Overall Frame Short Side").Value = 6
						For Each setWindow As Window In windowset.Windows
							If setWindow.Dimensions("Frame Short Side") IsNot Nothing Then
								If setWindow.Dimensions("Frame Short Side").Value < 6 Then
									setWindow.Dimensions("Frame Short Side").Value = 6
								End If
							End If
						Next
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' True when the window has a parent windowset whose GrowSize is off, which is the keep-size
	''' mode. A window without a parent gives False.
	''' </summary>
	Private Function IsWindowSetToKeepsize(ByVal oW As Window) As Boolean
		Dim result As Boolean = False

		If oW.ParentWindowset IsNot Nothing Then
			If oW.ParentWindowset.GrowSize Then
				result = False
			Else
				result = True
			End If
		End If

		Return result
	End Function

	''' <summary>
	''' Counts the Sidelite windows in the set; transoms count only once BeforeWindowSetFillWindows
	''' has converted them.
	''' </summary>
	Private Function get_SideliteCount(ByVal oWS As Windowset) As Integer
		Dim result As Integer = 0
		For i = 0 To oWS.Windows.Count - 1
			If oWS.Windows(i).ProductType = ProductTypes.Sidelite Then
				result += 1
			End If
		Next

		Return result
	End Function

	''' <summary>
	''' After the base fill, this raises visible short sides below 6 to 6 and relabels Call Width
	''' and Call Height for door and sidelite types, in English or French. It then rewrites the
	''' labels of the custom frame height answers to show a size range.
	''' </summary>
	Public Overrides Sub AfterWindowSetFillWindows(ByVal windowset As AWindowset)
		MyBase.AfterWindowSetFillWindows(windowset)

		Dim sidLiteTotalWidth As Double = 0
		Dim sidLitePanelWidth As Double = 0

		For Each oWindow As Window In windowset.Windows
			If oWindow.Dimensions("Frame Short Side") IsNot Nothing Then

				If oWindow.Dimensions("Frame Short Side").Visible Then
					If oWindow.Dimensions("Frame Short Side").Value < 6 Then
						oWindow.Dimensions("Frame Short Side").Value = 6
					End If
				End If
			End If

			' Sidelites get a sidelite label and the listed door types get a slab label. The
			' French or English choice comes from CommonConstants.IsFrenchClient for this window.
			If Not (oWindow.Dimensions("Call Width") Is Nothing) Then
				Select Case oWindow.ProductType
					Case ProductTypes.HingedDoor, ProductTypes.ScreenBifoldPatioDoor, ProductTypes.MultiSlidingDoor, _
					  ProductTypes.MultiFoldDoor, ProductTypes.Sidelite
						If oWindow.ProductType = ProductTypes.Sidelite Then
							If CommonConstants.IsFrenchClient(Nothing, oWindow) Then
								oWindow.Dimensions("Call Width").DisplayName = "Largueur Volet Latéral"
							Else
								oWindow.Dimensions("Call Width").DisplayName = "Sidelite Width"
							End If
						Else
							If CommonConstants.IsFrenchClient(Nothing, oWindow) Then
								oWindow.Dimensions("Call Width").DisplayName = "Largueur Panneau Porte"
							Else
								oWindow.Dimensions("Call Width").DisplayName = "Door Slab Width"
							End If
						End If
						Exit Select
					Case Else 'Make sure other product are good
				End Select
			End If
			Dim oDimension As Dimension = oWindow.Dimensions("Call Height")

			If Not (oDimension Is Nothing) Then

				Select Case oWindow.ProductType
					Case ProductTypes.HingedDoor, ProductTypes.ScreenBifoldPatioDoor, ProductTypes.MultiSlidingDoor, ProductTypes.MultiFoldDoor, ProductTypes.Sidelite
						If CommonConstants.IsFrenchClient(Nothing, oWindow) Then
							oDimension.DisplayName = "Hauteur Panneau"
						Else
							oDimension.DisplayName = "Slab Height"
						End If
						Exit Select
					Case Else 'Make sure other product are good
				End Select


				' For each visible, negative-valued answer whose backend name contains "Custom
				' Frame Height", the first visible positive answer whose display name appears in
				' that backend name supplies the upper bound of the range.
				For Each originalAnswer As Answer In oDimension.Answers
					If originalAnswer.FloatValue < 0 Then
						If originalAnswer.Visible AndAlso originalAnswer.BackendName.Contains("Custom Frame Height") Then
							For Each validAnswer As Answer In oDimension.Answers
								If (validAnswer.Visible And validAnswer.FloatValue > 0) AndAlso originalAnswer.BackendName.Contains(validAnswer.DisplayName) Then
									Dim replacValue As Single = 0
									' The offset below the bound is chosen by substring in this
									' order: 79 or 75 7/8 gives 60.625, 83 or 84 gives 4, and 95
									' gives 12; anything else gives 0. For example, a bound of 84
									' gives the range 80 to 84.
									If originalAnswer.BackendName.Contains("79") Or originalAnswer.BackendName.Contains("75 7/8") Then
										replacValue = 60 + 0.625
									ElseIf originalAnswer.BackendName.Contains("83") Or originalAnswer.BackendName.Contains("84") Then
										replacValue = 4
									ElseIf originalAnswer.BackendName.Contains("95") Then
										replacValue = 12
									End If

									Dim billingLenght As Single = validAnswer.FloatValue
									Dim lenght As Single = billingLenght - replacValue

									Dim divider As String
									If CommonConstants.IsFrenchClient(Nothing, oWindow) Then
										divider = " à "
									Else
										divider = " to "
									End If
									' A label that already contains the divider is skipped, so
									' repeated fills do not append a second range.
									If originalAnswer.DisplayName.Contains(divider) Then Exit For
									' Keeps the text up to three characters before the first
									' double quote. The display name must contain a double quote
									' at index 3 or later, or Substring throws, and there is no
									' Catch here.
									originalAnswer.DisplayName = originalAnswer.DisplayName.Substring(0, originalAnswer.DisplayName.IndexOf(Chr(34)) - 3).Trim
									' Appends " (low" to high")" using the language-specific
									' divider, for example " (80" to 84")".
									originalAnswer.DisplayName = originalAnswer.DisplayName & " (" & lenght & Chr(34) & divider & billingLenght & Chr(34) & ")"
									Exit For

								End If
							Next
						End If
					End If
				Next

			End If


		Next

	End Sub

	''' <summary>
	''' Returns the frame height and width adders through the ByRef parameters. Add-ons are looked
	''' up by answer backend name, with "-" as the default, and all lookups are skipped unless the
	''' Frame group and its Frame Thickness question exist. Once inside, dWidth and dHeight are
	''' always overwritten, so callers get 0 for a missing or non-numeric add-on.
	''' </summary>
	Public Sub CalculateFrameBasedOnThickness(ByVal oWindow As Window, ByRef dHeight As Double, ByRef dWidth As Double)
		Dim mullCnt As Integer

		' Table identifier passed as the first argument of every LookupAttribute call in this
		' method.
		Dim gaugeAdder As Integer = 13 + 121 + 12
		Dim sGauge As String
		Dim sWidthAddon As String
		Dim sHeightAddon As String
		Dim sSillHeightAddon As String
		Dim sAstragalWidthAddon As String

		If oWindow.QuestionGroups("Frame") IsNot Nothing Then

			If Not (oWindow.QuestionGroups("Frame").Questions("Frame Thickness") Is Nothing) Then
				sGauge = oWindow.QuestionGroups("Frame").Questions("Frame Thickness").CurrentAnswerBackendName
				sHeightAddon = oWindow.LookupAttribute(gaugeAdder, sGauge, "Height Addon", "-")
				sWidthAddon = oWindow.LookupAttribute(gaugeAdder, sGauge, "Width Addon", "-")

				If Not (oWindow.QuestionGroups("Frame").Questions("Sill Type") Is Nothing) Then
					sGauge = oWindow.QuestionGroups("Frame").Questions("Sill Type").CurrentAnswerBackendName
					' The sill add-on is kept separately and added on top of the height add-on
					' further down.
					sSillHeightAddon = oWindow.LookupAttribute(gaugeAdder, sGauge, "Height Addon", "-")
				End If


				If Not (CType(oWindow.QuestionGroups(qgUNITTYPE), QuestionGroup) Is Nothing) _
				  AndAlso Not (CType(oWindow.QuestionGroups(qgUNITTYPE), QuestionGroup).Questions("Operation / Venting") Is Nothing) Then
					' The astragal add-on comes from the Operation / Venting answer; a Hinges on
					' Sidelite question, when present, replaces it with the hinged sidelite
					' add-on, because that lookup runs second.
					sAstragalWidthAddon = oWindow.LookupAttribute(gaugeAdder, CType(oWindow.QuestionGroups(qgUNITTYPE), QuestionGroup).Questions("Operation / Venting").CurrentAnswerBackendName, "Astragal Width Addon", "-")
				End If

				If Not (CType(oWindow.QuestionGroups("Hardware"), QuestionGroup) Is Nothing) AndAlso Not (CType(oWindow.QuestionGroups("Hardware"), QuestionGroup).Questions("Hinges on Sidelite") Is Nothing) Then
					sAstragalWidthAddon = oWindow.LookupAttribute(gaugeAdder, CType(oWindow.QuestionGroups("Hardware"), QuestionGroup).Questions("Hinges on Sidelite").CurrentAnswerBackendName, "Hinged SL Width Addon", "-")
				End If

				' If any window in the set has an Outswing orientation and this window's sill is
				' not Handicapped, the height add-on is looked up by "Outswing" instead of the
				' frame thickness. The first such window ends the loop.
				For Each ow As Window In oWindow.ParentWindowset.Windows
					If ow IsNot Nothing Then
						If ow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
							Dim oQGUnitType As QuestionGroup = ow.QuestionGroups(qgUNITTYPE)
							If oQGUnitType.Questions("Swing Orientation") IsNot Nothing Then
								Dim sQSwingOrientation As Question = oQGUnitType.Questions("Swing Orientation")
								If sQSwingOrientation.CurrentAnswerBackendName = "Outswing" AndAlso _
								   oWindow.QuestionGroups("Frame").Questions("Sill Type") IsNot Nothing Then

									If oWindow.QuestionGroups("Frame").Questions("Sill Type").CurrentAnswerBackendName <> "Handicapped" Then
										sGauge = sQSwingOrientation.CurrentAnswerBackendName
										sHeightAddon = oWindow.LookupAttribute(gaugeAdder, sGauge, "Height Addon", "-")
										Exit For
									End If
								End If
							End If
						End If
					End If
				Next

				Dim single1 As Single
				Dim parseText = sWidthAddon
				' TryParse sets single1 to 0 on failure, so the "-" default becomes "0" and the
				' IsNumeric checks below then assign 0 to dWidth and dHeight.
				Single.TryParse(parseText, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture.NumberFormat, single1)
				sWidthAddon = single1
				parseText = sHeightAddon
				Single.TryParse(parseText, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture.NumberFormat, single1)

				sHeightAddon = single1

				If sWidthAddon <> "" AndAlso IsNumeric(sWidthAddon) Then
					dWidth = CDbl(sWidthAddon)
				End If

				' With continuous-structural or double-jamb continuous mulling and a nonzero width
				' add-on, the add-on is shared across 1 plus one for each side that has mulls.
				' With mulls on both sides it is zeroed; for example, 0.5 with left mulls only
				' becomes 0.25.
				If (CommonConstants.GetQuestionCurrentBackEndValue(oWindow, qgUNITTYPE, "Mulling Construction Method", True, "") = "Continuous-Structural" And Not dWidth = 0) OrElse _
				   (CommonConstants.GetQuestionCurrentBackEndValue(oWindow, qgUNITTYPE, "Mulling Construction Method", True, "") = "Double-Jamb Continuous" And Not dWidth = 0) Then
					mullCnt = 1
					If oWindow.LeftMulls IsNot Nothing Then
						' The loop body runs at most once; it only detects whether the collection
						' has any element.
						For Each oWindowMull As Mull In oWindow.LeftMulls
							mullCnt += 1
							Exit For
						Next
					End If
					If oWindow.RightMulls IsNot Nothing Then
						For Each oWindowMull As Mull In oWindow.RightMulls
							mullCnt += 1
							Exit For
						Next
					End If
					Select Case mullCnt
						Case 3
							dWidth = 0
						Case Else
							dWidth = dWidth / mullCnt
					End Select
				End If

				' The astragal or hinged sidelite add-on is added after the mull split, so it is
				' never divided.
				If sAstragalWidthAddon <> "" AndAlso IsNumeric(sAstragalWidthAddon) Then
					dWidth += CDbl(sAstragalWidthAddon)
				End If

				If sHeightAddon <> "" AndAlso IsNumeric(sHeightAddon) Then
					dHeight = CDbl(sHeightAddon)
				End If
				If sSillHeightAddon <> "" AndAlso IsNumeric(sSillHeightAddon) Then
					dHeight += CDbl(sSillHeightAddon)
				End If

				' Bifold doors take 3 5/8 off the height and 1 5/8 off the width after all
				' add-ons. For example, add-ons of 0 give -3.625 and -1.625.
				If oWindow.ProductType = ProductTypes.BifoldDoor Then
					dHeight -= 3 + (5.0F / 8.0F)
					dWidth -= 1 + (5.0F / 8.0F)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Makes the visible dimension's answer list match the answers currently visible on the hidden
	''' one, matching by backend name. Answers that exist only on the visible dimension stay hidden.
	''' </summary>
	Private Sub SetCallDoorSideliteCallWidthAnswerVisibility(ByVal oVisibleDimension As Dimension, ByVal oInvisibleDimension As Dimension)
		oVisibleDimension.Answers.HideAllAnswers()

		For Each currentAnswer As Answer In oInvisibleDimension.Answers
			If currentAnswer.Visible AndAlso Not (oVisibleDimension.Answers(currentAnswer.BackendName) Is Nothing) Then
				oVisibleDimension.Answers(currentAnswer.BackendName).Visible = True
			End If
		Next
	End Sub

	Protected Overrides Sub SyncCallSizeToFrameSize(ByVal SourceWindow As AWindow)
		Dim heightAdder As Single
		Dim widthAdder As Single

		' The base sync runs first; everything below adjusts the Height and Width it produced.
		MyBase.SyncCallSizeToFrameSize(SourceWindow)

		' ************************************ Post Call Size ************************************
		If (SourceWindow.ProductType = ProductTypes.SlidingDoor) Or _
		  (SourceWindow.ProductType = ProductTypes.BayerDoor) Or _
		  (SourceWindow.ProductType = ProductTypes.GlassSwingPatioDoor) Or _
		  (SourceWindow.ProductType = ProductTypes.HistoricGlassSwingPatioDoor) Then

		Else
			' ************************************ Post Call Size ************************************

			If SourceWindow.Height Mod (1 / 16.0) <> 0 Then
				' Rounds height and width up to the next 1/16; 1/16 is exact in binary, so Mod is
				' reliable here. For example, 30.03 becomes 30.0625. Slider types skip this
				' rounding.
				SourceWindow.Height += (1 / 16.0) - (SourceWindow.Height Mod (1 / 16.0))
			End If
			If SourceWindow.Width Mod (1 / 16.0) <> 0 Then
				SourceWindow.Width += (1 / 16.0) - (SourceWindow.Width Mod (1 / 16.0))
			End If

			' ************************************ Post Call Size ************************************

			Dim PanelWidth As Single = 0

			If Not (SourceWindow.Dimensions("Panel Width") Is Nothing) Then
				PanelWidth = SourceWindow.Dimensions("Panel Width").Value
			End If

			If PanelWidth > 0 Then
				' Panel count used to spread the panel width rounding: 1 by default, 2 for glass
				' bifold, screen swing and screen bifold, 3 for multi sliding and 4 for multi
				' fold. These match numberOfPanels in GetHingeDoor_DoorSlabPanelWidth.
				Dim call_number = 1

				Select Case SourceWindow.ProductType
					Case ProductTypes.MultiSlidingDoor
						call_number = 3
					Case ProductTypes.GlassBifoldPatioDoor, ProductTypes.ScreenSwingPatioDoor, ProductTypes.ScreenBifoldPatioDoor
						call_number = 2
					Case ProductTypes.MultiFoldDoor
						call_number = 4
				End Select
				' Widens the unit by the panel's shortfall to the next 1/16 for each panel. For
				' example, a panel of 15.9 is 0.0375 short, so a multi fold door gains 0.15 and is
				' then rounded up to 1/16 again.
				If PanelWidth Mod (1 / 16.0) <> 0 Then
					Dim to_add As Single = 0
					to_add = (1 / 16.0) - (PanelWidth Mod (1 / 16.0))
					SourceWindow.Width += call_number * to_add
					If SourceWindow.Width Mod (1 / 16.0) <> 0 Then
						SourceWindow.Width += (1 / 16.0) - (SourceWindow.Width Mod (1 / 16.0))
					End If
				End If
			End If



		End If

		' In keep-size mode the sidelite widths and heights are synchronised first and only the
		' height adder is applied. In grow mode the width adder is applied to whichever call width
		' is active.
		If IsWindowSetToKeepsize(SourceWindow) Then
			SynchWindowToFrameSize(SourceWindow)


			Me.CalculateFrameBasedOnThickness(SourceWindow, heightAdder, widthAdder)

			If Not (SourceWindow.Dimensions("Call Height") Is Nothing) AndAlso SourceWindow.Dimensions("Call Height").Value > 0 Then
				SourceWindow.Height += heightAdder
			End If
		Else
			Me.CalculateFrameBasedOnThickness(SourceWindow, heightAdder, widthAdder)

			If Not (SourceWindow.Dimensions("Call Width") Is Nothing) AndAlso SourceWindow.Dimensions("Call Width").Value > 0 AndAlso SourceWindow.Dimensions("Call Width").Visible Then


				' The width adder is added only while Width still equals Call Width, so running
				' this again after the addition leaves the width unchanged.
				If (SourceWindow.Width = SourceWindow.Dimensions("Call Width").Value) Then
					SourceWindow.Width += widthAdder
				End If
			ElseIf Not (SourceWindow.Dimensions("Door Call Width") Is Nothing) AndAlso SourceWindow.Dimensions("Door Call Width").Value > 0 AndAlso SourceWindow.Dimensions("Door Call Width").Visible Then

				' The door and sidelite call widths set the width outright as call width plus
				' adder, so repeated calls give the same result.
				SourceWindow.Width = SourceWindow.Dimensions("Door Call Width").Value + widthAdder
			ElseIf Not (SourceWindow.Dimensions("Sidelite Call Width") Is Nothing) AndAlso SourceWindow.Dimensions("Sidelite Call Width").Value > 0 AndAlso SourceWindow.Dimensions("Sidelite Call Width").Visible Then
				SourceWindow.Width = SourceWindow.Dimensions("Sidelite Call Width").Value + widthAdder
			End If
			If Not (SourceWindow.Dimensions("Call Height") Is Nothing) AndAlso SourceWindow.Dimensions("Call Height").Value > 0 Then
				SourceWindow.Height += heightAdder
			End If
		End If

		' BayerDoor: keeps the frame width in line with the window that starts where this one ends
		' vertically, with the amount chosen by series. Exceptions anywhere in this block are
		' swallowed.
		If SourceWindow.ProductType = ProductTypes.BayerDoor Then

			Try
				Dim SliderPanelInSidelitePosition = False
				If Not (SourceWindow.QuestionGroups(qgUNITTYPE) Is Nothing) Then
					If Not (SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") Is Nothing) Then
						If Not (SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer Is Nothing) Then
							' A center operating panel is treated as a slider panel in the
							' sidelite position, which takes the first branch below.
							Select Case SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer.BackendName
								Case "Center Panel Operating Left", "Center Panel Operating Right"
									SliderPanelInSidelitePosition = True
								Case Else
							End Select
						End If
					End If
				End If
				If SliderPanelInSidelitePosition Then
					Dim CallWidthValue As Single = 0
					If Not (SourceWindow.Dimensions("Call Width") Is Nothing) Then
						CallWidthValue = SourceWindow.Dimensions("Call Width").Value
					End If
					Dim NewParentWidth As Double = 0
					If CallWidthValue > 0 Then
						Dim OtherSiteWindowIsPresent As Boolean = False
						Dim oSiteWindow As Window = Nothing

						If Not (SourceWindow.ParentCommon Is Nothing) Then
							For Each otherWindow As Window In SourceWindow.ParentCommon.Windows
								If Not (otherWindow.Equals(SourceWindow)) Then
									' The neighbour must start exactly at this window's bottom
									' edge and share both its left and right edges.
									If otherWindow.StartY = SourceWindow.StartY + SourceWindow.Height AndAlso otherWindow.StartX = SourceWindow.StartX AndAlso otherWindow.StartX + otherWindow.Width = SourceWindow.StartX + SourceWindow.Width Then
										OtherSiteWindowIsPresent = True
										oSiteWindow = otherWindow
									End If
								End If
							Next
						End If

						' Frame Width grows by 1 7/16 for series 4 and 5 and by 4 for series 2, 6
						' and 19 on every call. Series 21 and 22 add 1 3/8, and 23 and 24 add 4,
						' only when the frame width is not already call width plus that amount.
						Select Case SourceWindow.SeriesID
							Case 4, 5
								SourceWindow.Dimensions("Frame Width").Value += 1 + (7.0F / 16)
								NewParentWidth = ((1) + (7.0F / 16))
							Case 21, 22
								If SourceWindow.Dimensions("Frame Width").Value <> CallWidthValue + 1 + (3.0F / 8) Then
									SourceWindow.Dimensions("Frame Width").Value += 1 + (3.0F / 8)
								End If
								NewParentWidth = ((1) + (7.0F / 16))

							Case 6
								SourceWindow.Dimensions("Frame Width").Value += 4
								NewParentWidth = (4)
							Case 2, 19
								SourceWindow.Dimensions("Frame Width").Value += 4
								NewParentWidth = (4)
							Case 23, 24
								If SourceWindow.Dimensions("Frame Width").Value <> CallWidthValue + 4 Then
									SourceWindow.Dimensions("Frame Width").Value += 4
								End If
								NewParentWidth = (4)
							Case Else

						End Select
						' The matching neighbour is re-synchronised, and the windowset's overall
						' frame width is set to this window's width.
						If OtherSiteWindowIsPresent And Not (oSiteWindow Is Nothing) Then
							Try
								SynchWindowToFrameSize(oSiteWindow)
								If Not (SourceWindow.ParentWindowset Is Nothing) Then
									If Not (SourceWindow.ParentWindowset.Dimensions("Overall Frame Width") Is Nothing) Then
										If SourceWindow.ParentWindowset.Dimensions("Overall Frame Width").Value <> SourceWindow.Width Then
											SourceWindow.ParentWindowset.Dimensions("Overall Frame Width").Value = SourceWindow.Width
										End If
									End If
								End If
							Catch ex As Exception

							End Try
						End If
					End If
				Else
					' Otherwise a neighbour with the same left edge counts as matching when its
					' right edge extends exactly the series amount beyond this window. For
					' example, in series 6 a 40-wide neighbour over a 36-wide door matches.
					Dim CallWidth As Single = 0
					If Not (SourceWindow.Dimensions("Call Width") Is Nothing) Then
						CallWidth = SourceWindow.Dimensions("Call Width").Value
					End If
					Dim NewParentWidth As Double = 0
					If CallWidth > 0 Then
						Dim oSiteWindow As Window = Nothing

						If Not (SourceWindow.ParentCommon Is Nothing) Then
							For Each otherWindow As Window In SourceWindow.ParentCommon.Windows
								If Not (otherWindow.Equals(SourceWindow)) Then
									If otherWindow.StartY = SourceWindow.StartY + SourceWindow.Height AndAlso otherWindow.StartX = SourceWindow.StartX Then
										Select Case SourceWindow.SeriesID
											Case 4, 5
												NewParentWidth = (1 + (7.0F / 16))
											Case 21, 22
												NewParentWidth = (1 + (7.0F / 16))
											Case 6
												NewParentWidth = (4)
											Case 2, 19, 23, 24
												NewParentWidth = (4)
											Case Else 'Make sure other product are good
										End Select
										' Any series not listed leaves the extension at 0, so only
										' a neighbour with the exact same right edge matches.
										If otherWindow.StartX + otherWindow.Width - NewParentWidth = (SourceWindow.StartX + SourceWindow.Width) Then
											Try
												If Not (otherWindow.ParentWindowset Is Nothing) Then
													If Not (otherWindow.ParentWindowset.Dimensions("Overall Frame Width") Is Nothing) Then
														If otherWindow.ParentWindowset.Dimensions("Overall Frame Width").Value <> SourceWindow.Width Then

															otherWindow.ParentWindowset.Dimensions("Overall Frame Width").Value = SourceWindow.Width
															otherWindow.Dimensions("Frame Width").Value = SourceWindow.Width
															' Updating the backup keeps the next
															' SynchWindowToFrameSize from putting back the older
															' overall width.
															BackupOfFrameWidth = SourceWindow.Width

														End If
													End If
												End If

												' Frame Width is assigned again after the sync
												' because SynchWindowToFrameSize can change the
												' neighbour's dimensions.
												SynchWindowToFrameSize(otherWindow)

												otherWindow.Dimensions("Frame Width").Value = SourceWindow.Width

											Catch ex As Exception

											End Try

										End If
									End If
								End If
							Next
						End If
					End If

				End If
			Catch ex As Exception

			End Try
		End If

		' An Undefined window sitting directly on a BayerDoor, with the same left edge but a
		' different right edge, takes the door's frame width for both its own frame width and its
		' overall frame width.
		If SourceWindow.ProductType = ProductTypes.Undefined Then
			If Not (SourceWindow.ParentCommon Is Nothing) Then
				For Each doorWindow As Window In SourceWindow.ParentCommon.Windows
					If doorWindow.ProductType = ProductTypes.BayerDoor Then

						If doorWindow.StartY = SourceWindow.StartY + SourceWindow.Height AndAlso doorWindow.StartX = SourceWindow.StartX Then

							If Not (doorWindow.StartX + doorWindow.Width = SourceWindow.StartX + SourceWindow.Width) Then

								SourceWindow.Dimensions("Frame Width").Value = doorWindow.Dimensions("Frame Width").Value
								SourceWindow.Dimensions("Overall Frame Width").Value = doorWindow.Dimensions("Frame Width").Value
							End If

						End If



					End If
				Next
			End If
		End If

		Try
			Dim factor As Single = 0

			If Not (SourceWindow.Dimensions("Call Height") Is Nothing) Then
				factor = SourceWindow.Dimensions("Call Height").Value
			End If

			' When a positive call height is selected, sliding, bayer and glass swing doors with
			' an All PVC Sill add 5/16 to Frame Height, except series 21 to 24. The addition
			' happens again on every call.
			If factor > 0 Then
				Select Case SourceWindow.SeriesID
					Case 21, 22, 23, 24
					Case Else
						Select Case SourceWindow.ProductType
							Case ProductTypes.SlidingDoor, ProductTypes.BayerDoor, ProductTypes.GlassSwingPatioDoor

								If Not (SourceWindow.QuestionGroups("Frame") Is Nothing) Then
									If Not (SourceWindow.QuestionGroups("Frame").Questions("Sill Type") Is Nothing) Then
										If Not (SourceWindow.QuestionGroups("Frame").Questions("Sill Type").CurrentAnswer Is Nothing) Then
											Select Case SourceWindow.QuestionGroups("Frame").Questions("Sill Type").CurrentAnswer.BackendName
												Case "All PVC Sill"
													SourceWindow.Dimensions("Frame Height").Value += (5 / 16.0F)
												Case Else

											End Select
										End If
									End If
								End If
						End Select

				End Select

			End If
		Catch ex As Exception
		End Try

	End Sub

	Public Function IsInternalOptionsEnabled(ByVal ow As Window) As Boolean

		If Not (ow Is Nothing) AndAlso Not (ow.QuestionGroups(qgUNITTYPE) Is Nothing) Then

			If Not (ow.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS) Is Nothing) _
			  AndAlso Not (ow.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS).CurrentAnswer Is Nothing) Then
				' True only when the internal options question exists, has an answer, and that
				' answer's backend name upper-cased is YES.
				If ow.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS).CurrentAnswerBackendName.ToUpper = "YES" Then
					Return True
				End If
			End If
		End If

		Return False
	End Function

	''' <summary>
	''' Runs the base call size filtering, then applies the same short-side minimum as the other
	''' entry points.
	''' </summary>
	Public Overrides Sub CallSizeFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)
		MyBase.CallSizeFiltering(SourceWindowset, SourceWindow)

		If Not (SourceWindow.Dimensions("Frame Short Side") Is Nothing) Then
			If SourceWindow.Dimensions("Frame Short Side").Visible Then
				If SourceWindow.Dimensions("Frame Short Side").Value <> -1 AndAlso SourceWindow.Dimensions("Frame Short Side").Value < 6 Then
					SourceWindow.Dimensions("Frame Short Side").Value = 6
					If Not (SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side") Is Nothing) Then
						If SourceWindow.ParentWindowset.Windows.Count = 1 Then
							SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side").Value = 6
						End If
					End If
					SourceWindow.Dimensions("Frame Short Side").Value = 6
				End If
			End If
		End If

	End Sub

	Protected Overrides Function GetWindowCallSizeAnswers(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow) As CallWidthToCallHeightList
		Return MyBase.GetWindowCallSizeAnswers(SourceWindowset, SourceWindow)
	End Function
	''' <summary>
	''' Does not call the base. It clamps the short side, reads one-shot sync flags from custom
	''' window properties, and for defined product types either re-selects call answers from the
	''' frame size or delegates to SynchWindowToFrameSize for keep-size sets that contain sidelites.
	''' </summary>
	Protected Overrides Sub SyncFrameSizeToCallSize(ByVal SourceWindow As AWindow)
		If Not (SourceWindow.Dimensions("Frame Short Side") Is Nothing) Then
			If SourceWindow.Dimensions("Frame Short Side").Visible Then
				If SourceWindow.Dimensions("Frame Short Side").Value <> -1 AndAlso SourceWindow.Dimensions("Frame Short Side").Value < 6 Then
					SourceWindow.Dimensions("Frame Short Side").Value = 6
					If Not (SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side") Is Nothing) Then
						If SourceWindow.ParentWindowset.Windows.Count = 1 Then
							SourceWindow.ParentWindowset.Dimensions("Overall Frame Short Side").Value = 6
						End If
					End If
					SourceWindow.Dimensions("Frame Short Side").Value = 6
				End If
			End If
		End If

		Dim SyncFrameWidthToCallWidth As Boolean = False
		Dim SyncFrameHeightToCallHeight As Boolean = False

		' A flag that is absent reads as False. CBool converts whatever value was stored.
		If Not IsNothing(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameWidthToCallWidth")) Then
			SyncFrameWidthToCallWidth = CBool(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameWidthToCallWidth"))
		End If
		If Not IsNothing(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameHeightToCallHeight")) Then
			SyncFrameHeightToCallHeight = CBool(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameHeightToCallHeight"))
		End If

		Dim oldHeight As Double = SourceWindow.Width
		Dim height As Double, width As Double
		Dim skipHandlingFrameSize As Boolean = True
		' Undefined product types get only the short-side clamp.
		If SourceWindow.ProductType <> ProductTypes.Undefined Then
			If IsWindowSetToKeepsize(SourceWindow) Then
				'get number of linked sidelite
				Dim scount As Integer = 0
				If Not (SourceWindow.ParentWindowset Is Nothing) Then
					scount = get_SideliteCount(SourceWindow.ParentWindowset)
				End If
				If scount > 0 Then
					skipHandlingFrameSize = False
				Else
					' A keep-size set without sidelites is switched to grow mode, so later
					' IsWindowSetToKeepsize checks return False for it.
					SourceWindow.ParentWindowset.GrowSize = True
					skipHandlingFrameSize = True
				End If
			End If
			If skipHandlingFrameSize Then
				CalculateFrameBasedOnThickness(SourceWindow, height, width)
				If SyncFrameWidthToCallWidth Then
					Dim oQdimension As Dimension = SourceWindow.Dimensions("Call Width")
					Dim frameWidthVaule As Single

					If Not (oQdimension Is Nothing) Then

						frameWidthVaule = SourceWindow.Dimensions.GetDimensionValue("Frame Width")
						' The target call value is the frame size minus the thickness adder. For
						' example, a frame width of 37.5 with a 1.5 adder targets 36.
						If frameWidthVaule - width <> oQdimension.Value Then
							' A negative frame together with a call value of 0 or -1 means neither
							' side is set, and nothing is rewritten.
							Dim hasFramhalked As Boolean = (frameWidthVaule < 0 And (oQdimension.Value = 0 Or oQdimension.Value = -1))
							If hasFramhalked = False Then
								Dim oAnswer As Answer
								StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> SyncCallSizeToFrameSize>  Call Width Dimension ""Call Width"" Updated To Syncronized With Frame Width Dimension ""Frame Width""", "", StatusErrorLevels.Information)
								' The call answer is first set to -99; if no visible answer equals
								' the target exactly, the dimension is left on that value.
								SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(oQdimension, -99)
								For Each oAnswer In oQdimension.Answers
									If oAnswer.Visible AndAlso oAnswer.FloatValue = frameWidthVaule - width Then
										oQdimension.CurrentAnswer = oAnswer
										Exit For
									End If
								Next
							End If
						End If
					End If
				End If

				' The flag is cleared whether or not a change was made, so each request syncs only
				' once.
				SharedLibrary.SetCustomWindowProperty(SourceWindow, "SyncFrameWidthToCallWidth", False)

				If SyncFrameHeightToCallHeight Then
					Dim oQdimension As Dimension = SourceWindow.Dimensions("Call Height")
					Dim FrameHeightValue As Single

					If Not (oQdimension Is Nothing) Then
						FrameHeightValue = SourceWindow.Dimensions.GetDimensionValue("Frame Height")
						If FrameHeightValue - height <> oQdimension.Value Then
							Dim hasFramhalked As Boolean = (FrameHeightValue < 0 And (oQdimension.Value = 0 Or oQdimension.Value = -1))
							If hasFramhalked = False Then

								StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> SyncCallSizeToFrameSize>  Call Height Dimension ""Call Height"" Updated To Syncronized With Frame Height Dimension ""Frame Height""", "", StatusErrorLevels.Information)
								SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(oQdimension, -99)
								For Each oAnswer As Answer In oQdimension.Answers
									If oAnswer.Visible AndAlso oAnswer.FloatValue = FrameHeightValue - height Then
										oQdimension.CurrentAnswer = oAnswer
										Exit For
									End If

								Next
							End If
						End If

					End If
				End If
				' Cleared unconditionally for the same reason as the width flag.
				SharedLibrary.SetCustomWindowProperty(SourceWindow, "SyncFrameHeightToCallHeight", False)

			Else
				' A keep-size set with sidelites recomputes sidelite widths and call heights from
				' the frame instead of selecting answers.
				SynchWindowToFrameSize(CType(SourceWindow, Window))
			End If
		End If
	End Sub

	''' <summary>
	''' Runs in two phases. First each sidelite's width is recomputed from the set's overall width
	''' minus the main door width and adders, shared among the sidelites. Then the chosen call
	''' height is spread as frame height across every window in the set.
	''' </summary>
	Private Sub SynchWindowToFrameSize(ByVal SourceWindow As Window)
		Dim hasMulls As Boolean = False

		Dim oldCallHeightValue As Single
		Dim i As Integer
		Dim mullConstruction As String = CSSharedFunctions.GetAnswerBackendName(SourceWindow, qgUNITTYPE, "Mulling Construction Method")
		' Modular mulling doubles the frame thickness deductions applied to the door width below.
		If mullConstruction.Contains("MODULAR") Then
			hasMulls = True
		End If

		If Not (SourceWindow.ParentWindowset Is Nothing) Then
			For i = 0 To SourceWindow.ParentWindowset.Windows.Count - 1
				Dim oWindow As Window = SourceWindow.ParentWindowset.Windows(i)
				Dim newParentWidth As Single = 0
				If Not (oWindow.ParentWindowset.Dimensions("Overall Frame Width") Is Nothing) Then
					newParentWidth = oWindow.ParentWindowset.Dimensions("Overall Frame Width").Value
				End If
				' A positive BackupOfFrameWidth that differs from the current overall width
				' replaces it, on both the dimension and the windowset's Width.
				If newParentWidth <> BackupOfFrameWidth AndAlso BackupOfFrameWidth > 0 Then
					newParentWidth = BackupOfFrameWidth
					oWindow.ParentWindowset.Dimensions("Overall Frame Width").Value = BackupOfFrameWidth
					oWindow.ParentWindowset.Width = BackupOfFrameWidth
				End If
				Dim scount As Integer = get_SideliteCount(oWindow.ParentWindowset)


				If oWindow.ProductType = ProductTypes.Sidelite Then

					' GetMainUnit returns the last door of the listed types in the set; if there
					' is none, the door width stays 0.
					Dim oDoor As Window = GetMainUnit(oWindow.ParentWindowset)
					Dim DoorWidthValue As Single = 0


					If Not (oDoor Is Nothing) Then
						Dim FrameAdder As Double = 0
						' A negative Door Call Width answer falls back to the door's current Frame
						' Width.
						DoorWidthValue = oDoor.Dimensions("Door Call Width").CurrentAnswer.FloatValue
						If DoorWidthValue < 0 Then
							DoorWidthValue = oDoor.Dimensions("Frame Width").Value
						End If
						Dim HeightFrameAdder As Double
						CalculateFrameBasedOnThickness(oDoor, HeightFrameAdder, FrameAdder)


						If Not (oWindow.QuestionGroups("Frame") Is Nothing) _
							  AndAlso Not (oWindow.QuestionGroups("Frame").Questions("Frame Thickness") Is Nothing) Then

							Dim sGauge As String = oWindow.QuestionGroups("Frame").Questions("Frame Thickness").CurrentAnswerBackendName


							' The door width adder is reduced by 1/4 for 1 1/2 frames and by 7/16
							' for 1 5/8 frames, doubled with modular mulls; 1 1/4 frames are not
							' reduced.
							If sGauge = "1 1/2""" Then
								If hasMulls Then
									FrameAdder = FrameAdder - 1.0F / 2
								Else
									FrameAdder = FrameAdder - 1.0F / 4
								End If
							ElseIf sGauge = "1 1/4""" Then


								If hasMulls Then

								End If


							ElseIf sGauge = "1 5/8""" Then
								If hasMulls Then
									FrameAdder = FrameAdder - 7.0F / 8
								Else
									FrameAdder = FrameAdder - 7.0F / 16
								End If
							End If
						End If

						DoorWidthValue = DoorWidthValue + FrameAdder
					End If

					Dim HeightFrameAdder2 As Double = 0
					Dim FrameAdder2 As Double = 0
					' The sidelite's own width adder is also counted against the space it can
					' take.
					CalculateFrameBasedOnThickness(oWindow, HeightFrameAdder2, FrameAdder2)
					DoorWidthValue = DoorWidthValue + FrameAdder2

					Dim NewWidth As Single = 0

					' For example, an overall width of 60 with a door width of 37 after adders
					' leaves 11.5 for each of two sidelites, or 23 for a single sidelite.
					If scount > 1 Then
						NewWidth = (newParentWidth - DoorWidthValue) / scount
					Else
						NewWidth = newParentWidth - DoorWidthValue
					End If

					' The call answer is set to -99 before the width is written directly, so the
					' computed width is not tied to one of the listed answers.
					SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(oWindow.Dimensions("Sidelite Call Width"), -99)
					oWindow.Dimensions("Sidelite Call Width").Value = NewWidth
					oWindow.Dimensions("Frame Width").Value = NewWidth

					oWindow.Width = NewWidth
				End If

			Next
		End If

		Dim oQHeight As Dimension = SourceWindow.Dimensions("Call Height")

		Dim height As Single = 0
		Dim oWidth As Single = 0
		Dim HeightAdder As Double = 0
		' HeightAdder is applied on top of a positive call height so the frame height includes the
		' thickness add-on.
		CalculateFrameBasedOnThickness(SourceWindow, HeightAdder, oWidth)
		If Not (oQHeight Is Nothing) AndAlso Not (oQHeight.CurrentAnswer Is Nothing) Then

			' A current answer whose backend name, without spaces, is "-1" means the height comes
			' from the overall frame height (the Else branch). Any other answer supplies its own
			' value.
			If oQHeight.CurrentAnswer.BackendName.ToUpper.Replace(" ", "") <> "-1" Then
				height = oQHeight.CurrentAnswer.FloatValue

				' Continues only when SetDimensionCurrentAnswer reports that the value was set.
				If SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(oQHeight, height) Then


					' A positive call height gives the overall frame height and every window's
					' frame height the value call height plus adder. For example, a call of 80
					' with a 1.5 adder gives 81.5. This is skipped when the overall height already
					' equals the bare call height.
					If height > 0 Then
						If SourceWindow.ParentWindowset.Dimensions("Overall Frame Height").Value <> height Then

							SourceWindow.ParentWindowset.Dimensions("Overall Frame Height").Value = height + HeightAdder
							If Not (SourceWindow.Dimensions("Frame Height") Is Nothing) Then

								SourceWindow.Dimensions("Frame Height").Value = height + HeightAdder
							End If
							For i = 0 To SourceWindow.ParentWindowset.Windows.Count - 1
								Dim oWindow As Window = SourceWindow.ParentWindowset.Windows(i)

								If Not (oWindow.Equals(SourceWindow)) Then

									If Not (oWindow.Dimensions("Frame Height") Is Nothing) Then

										oWindow.Dimensions("Frame Height").Value = height + HeightAdder
									End If
								End If
							Next

						End If
					Else

						' A negative call height takes the overall frame height instead, raises it
						' to 29 5/8 when below 26, and caps it by the answer value: -97 caps at 87
						' 5/8, -98 at 98 5/8 and -99 at 82 5/8. For example, an overall of 90
						' under -97 becomes 87.625.
						If SourceWindow.ParentWindowset.Dimensions("Overall Frame Height").Value > 0 Then

							oldCallHeightValue = height
							height = SourceWindow.ParentWindowset.Dimensions("Overall Frame Height").Value
							If height < 26 Then
								height = 29 + 5.0F / 8
							End If
							Select Case oldCallHeightValue
								Case -97
									If height > 87 + 5.0F / 8 Then
										height = 87 + 5.0F / 8
									End If
								Case -98
									If height > 98 + 5.0F / 8 Then
										height = 98 + 5.0F / 8
									End If
								Case -99
									If height > 82 + 5.0F / 8 Then
										height = 82 + 5.0F / 8
									End If
							End Select
							For i = 0 To SourceWindow.ParentWindowset.Windows.Count - 1
								Dim oWindow As Window = SourceWindow.ParentWindowset.Windows(i)

								If Not (oWindow.Equals(SourceWindow)) Then

									If Not (oWindow.Dimensions("Frame Height") Is Nothing) Then

										oWindow.Dimensions("Frame Height").Value = height
										oWindow.Dimensions("Call Height").Value = height
									End If
								End If
							Next

						End If
					End If
				End If
			Else
				' For a "-1" answer, the overall frame height is copied unchanged, with no adder,
				' to this window and every other window's frame and call heights.
				Dim height2 As Single = SourceWindow.ParentWindowset.Dimensions("Overall Frame Height").Value
				SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(oQHeight, height2)

				If Not (SourceWindow.Dimensions("Frame Height") Is Nothing) Then

					SourceWindow.Dimensions("Frame Height").Value = height2
					SourceWindow.Dimensions("Call Height").Value = height2
				End If

				For i = 0 To SourceWindow.ParentWindowset.Windows.Count - 1
					Dim oWindow As Window = SourceWindow.ParentWindowset.Windows(i)

					If Not (oWindow.Equals(SourceWindow)) Then

						If Not (oWindow.Dimensions("Frame Height") Is Nothing) Then

							oWindow.Dimensions("Frame Height").Value = height2
							oWindow.Dimensions("Call Height").Value = height2
						End If
					End If
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Returns the last HingedDoor, ScreenBifoldPatioDoor, MultiSlidingDoor or GlassSwingPatioDoor
	''' in the set, or Nothing when the set is Nothing or has none of these types.
	''' </summary>
	Private Function GetMainUnit(ByVal oWS As Windowset) As Window
		Dim oWindow As Window = Nothing

		If Not (oWS Is Nothing) Then
			For i = 0 To oWS.Windows.Count - 1
				Select Case oWS.Windows(i).ProductType
					Case ProductTypes.HingedDoor
						oWindow = CType(oWS.Windows(i), Window)
					Case ProductTypes.ScreenBifoldPatioDoor
						oWindow = CType(oWS.Windows(i), Window)
					Case ProductTypes.MultiSlidingDoor
						oWindow = CType(oWS.Windows(i), Window)
					Case ProductTypes.GlassSwingPatioDoor
						oWindow = CType(oWS.Windows(i), Window)
				End Select
			Next
		End If

		Return oWindow
	End Function


	''' <summary>
	''' Appends the value of call size answer to the value which is greater than 20
	''' </summary>
	''' <remarks></remarks>
	Private Sub AppendSizeValuetoCallSize(ByVal window As AWindow)

		' width
		If Not (window.Dimensions("Call Width") Is Nothing) Then
			' For slider-type windows, every visible answer above 20 is relabelled as its backend
			' prefix, a unit mark, the fractional inches to 1/32 and the rounded millimetres. For
			' example, 35.5 shows as 902 mm.
			Select Case window.ProductType
				Case ProductTypes.SlidingDoor, ProductTypes.BayerDoor, ProductTypes.SecurityDoor, ProductTypes.GlassSwingPatioDoor, ProductTypes.FanfoldDoor
					For Each oAnswer As Answer In window.Dimensions("Call Width").Answers
						If Not (oAnswer Is Nothing) AndAlso oAnswer.Visible AndAlso oAnswer.DisplayName IsNot Nothing AndAlso oAnswer.DisplayName.Length > 0 Then
							Dim answerFloatValue As Single = 0
							' The three attempts cover values written with either a period or a
							' comma as the decimal separator. If none parses, the value stays 0
							' and the answer is skipped.
							If (IsNumeric(oAnswer.FloatValue)) Then
								answerFloatValue = CSng(oAnswer.FloatValue)
							ElseIf IsNumeric(oAnswer.FloatValue.ToString.Replace(",", ".")) Then
								answerFloatValue = CSng(oAnswer.FloatValue.ToString.Replace(",", "."))
							ElseIf IsNumeric(oAnswer.FloatValue.ToString.Replace(".", ",")) Then
								answerFloatValue = CSng(oAnswer.FloatValue.ToString.Replace(".", ","))
							End If

							If answerFloatValue > 20 Then
								' The value's text, in both separator forms, is removed from the
								' backend name; what remains is the prefix shown in the label.
								Dim appendValue As String = oAnswer.BackendName.Replace(answerFloatValue.ToString.Replace(".", ","), "").Replace(answerFloatValue.ToString.Replace(",", "."), "")
								' A one-character prefix, or exactly "10" or "12", is marked with
								' a single quote; anything else gets a double quote.
								If Not (appendValue.Length = 1 OrElse (appendValue = "10" OrElse appendValue = "12")) Then
									oAnswer.DisplayName = appendValue & Chr(34) & " (" & CSSharedFunctions.dec2frac(answerFloatValue, 1 / 32) & Chr(34) & "," & vbNewLine & Math.Round(answerFloatValue * 25.4, 0).ToString & " mm)"
								Else
									oAnswer.DisplayName = appendValue & "'" & " (" & CSSharedFunctions.dec2frac(answerFloatValue, 1 / 32) & Chr(34) & "," & vbNewLine & Math.Round(answerFloatValue * 25.4, 0).ToString & " mm)"
								End If
								' Every hyphen in the finished label is turned into a single
								' quote.
								oAnswer.DisplayName = oAnswer.DisplayName.Replace("-", "'")
							End If
						End If
					Next
				Case Else 'Make sure other product are good
			End Select
		End If

		' Height
		If Not (window.Dimensions("Call Height") Is Nothing) Then
			Select Case window.ProductType
				Case ProductTypes.SlidingDoor, ProductTypes.BayerDoor, ProductTypes.SecurityDoor, ProductTypes.GlassSwingPatioDoor, ProductTypes.FanfoldDoor
					For Each oAnswer As Answer In window.Dimensions("Call Height").Answers
						If Not (oAnswer Is Nothing) AndAlso oAnswer.Visible AndAlso oAnswer.DisplayName IsNot Nothing AndAlso oAnswer.DisplayName.Length > 0 Then
							Dim answerFloatValue As Single = 0
							If (IsNumeric(oAnswer.FloatValue)) Then
								answerFloatValue = CSng(oAnswer.FloatValue)
							ElseIf IsNumeric(oAnswer.FloatValue.ToString.Replace(",", ".")) Then
								answerFloatValue = CSng(oAnswer.FloatValue.ToString.Replace(",", "."))
							ElseIf IsNumeric(oAnswer.FloatValue.ToString.Replace(".", ",")) Then
								answerFloatValue = CSng(oAnswer.FloatValue.ToString.Replace(".", ","))
							End If

							If answerFloatValue > 20 Then
								' 81.5 always gets a fixed label of 81 1/2 inches (2070 mm)
								' instead of the prefix-based one.
								If answerFloatValue = 81.5 Then
									oAnswer.DisplayName = "81 1/2" & Chr(34) & " (" & Math.Round(answerFloatValue * 25.4, 0).ToString & " mm)"
								Else
									' Height labels use the same prefix rule as widths, except
									' that only a one-character prefix gets the single quote mark.
									If oAnswer.BackendName.Replace(answerFloatValue.ToString.Replace(".", ","), "").Replace(answerFloatValue.ToString.Replace(",", "."), "").Length = 1 Then
										oAnswer.DisplayName = oAnswer.BackendName.Replace(answerFloatValue.ToString.Replace(".", ","), "").Replace(answerFloatValue.ToString.Replace(",", "."), "") & "'" & " (" & CSSharedFunctions.dec2frac(answerFloatValue, 1 / 32) & Chr(34) & "," & vbNewLine & Math.Round(answerFloatValue * 25.4, 0).ToString & " mm)"
									Else
										oAnswer.DisplayName = oAnswer.BackendName.Replace(answerFloatValue.ToString.Replace(".", ","), "").Replace(answerFloatValue.ToString.Replace(",", "."), "") & Chr(34) & " (" & CSSharedFunctions.dec2frac(answerFloatValue, 1 / 32) & Chr(34) & "," & vbNewLine & Math.Round(answerFloatValue * 25.4, 0).ToString & " mm)"
									End If
									oAnswer.DisplayName = oAnswer.DisplayName.Replace("-", "'")
								End If
							End If
						End If
					Next
				Case Else
			End Select
		End If
	End Sub

	''' <summary>
	''' Rounds the absolute value to the nearest multiple of precision and splits it into a whole
	''' part and a fraction, which is reduced by a common divisor. For example, 2.375 at 1/8 gives
	''' "2 3/8". The sign is always dropped.
	''' </summary>
	<Obsolete("Use CSSharedFunctions.dec2frac() instead")>
	Private Function dec2frac(ByVal dec As Single, ByVal precision As Single) As String

		Dim result As String = ""
		dec = Math.Abs(dec)
		dec = Math.Round((dec / precision), 0)
		dec = dec * precision

		Dim a1 As Single = Math.Floor(dec)
		Dim a2 As Single = dec - a1

		' if no fraction, entire number is whole
		If a2 = 0 Then Return a1.ToString()

		' determine number of fractional digits
		' loop if needed until digits >= 10 ^ d
		Dim d As Integer = 0
		' The fraction is scaled by 10 until it is whole, so 0.375 becomes 375 over 10^3.
		While a2 Mod 1 <> 0
			a2 *= 10
			d += 1
		End While

		' find greatest common divisor
		Dim n As Double = a2
		Dim m As Double = Math.Pow(10, d)
		Dim g As Double = 0

		' Keeps the largest f up to m that divides both numerator and denominator; 375/1000
		' reduces by 125 to 3/8.
		For f As Integer = 0 To m
			If (n Mod f = 0) And (m Mod f = 0) Then
				g = f
			End If
		Next

		' With no divisor found, an empty string is returned.
		If g = 0 Then Return ""
		' divide by gcd
		n /= g
		m /= g

		' a2 / 10 ^ d = n / m
		' special cases for simple fractions
		If a1 = 0 Then
			result = n.ToString() & "/" & m.ToString()
		Else
			result = a1.ToString() & " " & n.ToString() & "/" & m.ToString()
		End If

		Return result

	End Function
#End Region

#Region "Windowset Dimension Filtering"
	''' <summary>
	''' Keeps the head length of a truncated hip shorter than the overall width. A new positive
	''' width at or below the head length clears the head length to -1. A new head length at or
	''' above the width is reverted to the old value; for example, a width of 40 rejects a head
	''' length of 45.
	''' </summary>
	Public Overrides Sub DimensionChangeLogicTruncatedHip(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)


		'put pointers to the dimensions that we're going to need so we don't have to look in the 
		'dimension hash every time - this should speed up the app slightly
		Dim oh As Dimension = Nothing
		Dim ow As Dimension = Nothing
		Dim os As Dimension = Nothing


		oh = windowset.Dimensions("Overall Frame Height")
		ow = windowset.Dimensions("Overall Frame Width")
		os = windowset.Dimensions("Overall Frame Head Length")

		'check to make sure that the new dimension is currently visible
		If Not (NewDimension Is Nothing) Then
			Select Case NewDimension.BackendName
				Case "Overall Frame Width"
					If NewDimension.Value > 0 Then
						If Not (os Is Nothing) Then
							If os.Value > 0 AndAlso NewDimension.Value <= os.Value Then
								os.Value = -1
							End If
						End If
					End If
				Case "Overall Frame Head Length"
					If Not (ow Is Nothing) Then
						If ow.Value > 0 AndAlso NewDimension.Value >= ow.Value Then
							'reject the change - this will cause it to run back
							'through the validation code in WindowDimensionLogic.vb but since this isn't 
							'so heavy it's not so big of a deal
							If Not (OldDimension Is Nothing) Then
								NewDimension.Value = OldDimension.Value
							End If
						End If
					End If
			End Select
		End If
	End Sub

	''' <summary>
	''' Copies the overall head length into each ArchTopAbovePlane window's Frame Head Length.
	''' Nothing happens unless all three overall dimensions exist.
	''' </summary>
	Public Overrides Sub FillTruncatedHip(ByVal windowset As AWindowset)

		Dim oWindow As Window = Nothing
		Dim oh As Dimension = Nothing
		Dim ow As Dimension = Nothing
		Dim os As Dimension = Nothing

		oh = windowset.Dimensions("Overall Frame Height")
		ow = windowset.Dimensions("Overall Frame Width")
		os = windowset.Dimensions("Overall Frame Head Length")
		If Not (oh Is Nothing) AndAlso Not (ow Is Nothing) AndAlso Not (os Is Nothing) Then

			For Each oWindow In windowset.Windows
				Select Case oWindow.WindowType
					Case WindowTypes.ArchTopAbovePlane
						If Not (oWindow.Dimensions("Frame Head Length") Is Nothing) Then
							oWindow.Dimensions("Frame Head Length").Value = os.Value
						End If
				End Select
			Next
		End If

	End Sub

	''' <summary>
	''' Keeps a right triangle's height and width tied to the roof pitch when pitch entry is Yes and
	''' the rise is positive, using the ratio rise over run. For example, a rise of 6 over a run of
	''' 12 with a width of 48 gives a height of 24.
	''' </summary>
	Public Overrides Sub DimensionChangeLogicRightTriangle(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
		' *******************************************************************************************************************
		' Purpose : changes all of the normal Cat A/AS dimension change logic into another window dimension change logic
		'                   called after the common window set change logic is run
		StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[RightTriangle]>")

		Dim isPitchChange As Boolean
		Dim oQuestionPitch As Dimension
		Dim oD1 As Dimension = windowset.Dimensions("Overall Frame Height")
		Dim oD2 As Dimension = windowset.Dimensions("Overall Frame Width")

		If NewDimension.DisplayName = "Roof Pitch Entry" Then
			oQuestionPitch = NewDimension
			If NewDimension.CurrentAnswer.DisplayName = "Yes" Then
				' Answering Yes to pitch entry resets the run to 12 before any ratio is taken.
				windowset.Dimensions("Roof Pitch Run").Value = 12
			End If
		Else
			oQuestionPitch = windowset.Dimensions("Roof Pitch Entry")
		End If

		isPitchChange = False
		If Not (oQuestionPitch Is Nothing) Then
			' The pitch only applies when the current answer is the Yes answer object itself and
			' the rise is positive.
			If oQuestionPitch.CurrentAnswer Is oQuestionPitch.Answers("Yes") Then
				' pitch is on
				If windowset.Dimensions("Roof Pitch Rise").Value > 0 Then
					isPitchChange = True
				End If
			End If
		End If

		Dim ratioPitch As Single = 0
		If isPitchChange Then
			ratioPitch = windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
		End If

		Select Case NewDimension.DisplayName
			Case "Overall Frame Width"
				oD2 = NewDimension
				If isPitchChange Then
					' Height is only updated when it differs from width times ratio by more than
					' 1/128, which avoids re-triggering on rounding noise.
					If (Math.Abs(oD1.Value - (oD2.Value * ratioPitch)) > (1.0 / 128)) Then
						windowset.TrackDimensionChange(oD1, (oD2.Value * ratioPitch), AnsweredBy.User)
					End If
				End If
			Case "Overall Frame Height"
				oD1 = NewDimension
				If isPitchChange Then
					' A height change sets the width directly, as height divided by ratio, without
					' tracking.
					oD2.Value = (oD1.Value / ratioPitch)
				End If
			Case "Roof Pitch Entry"
				' Turning pitch entry on derives the rise from the current height and width over
				' the run and locks the overall height.
				If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
					If oD1.Value > 0 And oD2.Value > 0 Then
						windowset.Dimensions("Roof Pitch Rise").Value = windowset.Dimensions("Roof Pitch Run").Value * oD1.Value / oD2.Value
					End If
					windowset.Dimensions("Overall Frame Height").Locked = True
				End If
			Case "Roof Pitch Rise"
				' A rise of zero or less is rejected by restoring the old value.
				If NewDimension.Value <= 0 Then
					NewDimension.Value = OldDimension.Value
				Else
					ratioPitch = NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
					If (oD2.Value > 0) Then
						If (Math.Abs(oD1.Value - (oD2.Value * ratioPitch)) > (1.0 / 128)) Then
							windowset.TrackDimensionChange(oD1, (oD2.Value * ratioPitch), AnsweredBy.User)
						End If
					End If
				End If
			Case "Roof Pitch Run"
				If NewDimension.Value <= 0 Then
					NewDimension.Value = OldDimension.Value
				ElseIf oD2.Value > 0 And oD1.Value > 0 Then
					' A new run recomputes the ratio, but only when both width and height are
					' already positive.
					ratioPitch = windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
					If (Math.Abs(oD1.Value - (oD2.Value * ratioPitch)) > (1.0 / 128)) Then
						windowset.TrackDimensionChange(oD1, (oD2.Value * ratioPitch), AnsweredBy.User)
					End If
				End If
		End Select
	End Sub

#End Region

#Region "Window Price Filtering"

	''' <summary>
	''' Slab height is the frame height minus a sill height chosen by sill type: plywood or
	''' handicapped 1 13/16, low profile or outswing butt 2 7/8, others 3 5/8. Outswings add back
	''' 1/4 unless the sill is handicapped. Slider types use GetSliderPanelHeight instead.
	''' </summary>
	Public Function GetRealSlabHeight(ByVal oWindow As Window) As Single

		Dim height As Single = 0
		Dim SillHeight As Single = 0

		If Not oWindow Is Nothing Then
			Dim oD As Dimension = oWindow.Dimensions("Frame Height")

			' It returns 0 when there is no positive Frame Height, no Frame group or no answered
			' Sill Type.
			If Not oD Is Nothing AndAlso Not oD.Value <= 0 Then
				Dim FrameHeight As Single = oD.Value

				Dim oQGFrame As QuestionGroup = oWindow.QuestionGroups("Frame")
				If Not oQGFrame Is Nothing Then
					Dim oQ As Question = oQGFrame.Questions("Sill Type")

					If Not oQ Is Nothing AndAlso Not oQ.CurrentAnswerBackendName Is Nothing Then
						If oQ.CurrentAnswerBackendName.ToUpper.Contains("PLYWOOD") Then
							SillHeight = 1.0F + 13.0F / 16.0F
						ElseIf oQ.CurrentAnswerBackendName.ToUpper.Contains("HANDICAPPED") Then
							SillHeight = 1.0F + 13.0F / 16.0F
						ElseIf oQ.CurrentAnswerBackendName.ToUpper.Contains("LOW PROFILE") Then
							SillHeight = 2.0F + 7.0F / 8.0F
						ElseIf oQ.CurrentAnswerBackendName.ToUpper.Contains("Outswing Butt Sill".ToUpper) Then
							SillHeight = 2.0F + 7.0F / 8.0F
						Else
							SillHeight = 2.0F + 7.0F / 8.0F + 3.0F / 4
						End If

						' For example, a frame of 82 with the default sill gives 78.375, or 78.625
						' for an outswing.
						height = FrameHeight - SillHeight


						Dim oQGUnittype As QuestionGroup = oWindow.QuestionGroups(qgUNITTYPE)
						If Not oQGUnittype Is Nothing Then
							Dim swingQuestion As Question = oQGUnittype.Questions("Swing Orientation")

							' The Outswing check is case-sensitive, while the sill checks compare
							' upper-cased text.
							If Not swingQuestion Is Nothing AndAlso Not swingQuestion.CurrentAnswerBackendName Is Nothing AndAlso (swingQuestion.CurrentAnswerBackendName.Contains("Outswing") And Not oQ.CurrentAnswerBackendName.ToUpper.Contains("HANDICAPPED")) Then
								height += 1.0F / 4
							End If
						End If
					End If
				End If
			End If
		End If

		If oWindow.ProductType = ProductTypes.SlidingDoor _
		OrElse oWindow.ProductType = ProductTypes.BayerDoor _
		OrElse oWindow.ProductType = ProductTypes.GlassSwingPatioDoor _
		OrElse oWindow.ProductType = ProductTypes.SecurityDoor Then
			height = CSSharedFunctions.GetSliderPanelHeight(oWindow)
		End If

		Return height
	End Function

	''' <summary>
	''' Looks through every non-sidelite window in the common and returns the value computed for the
	''' last one that has a call width answer. There is no early exit, so each qualifying window
	''' replaces the previous result.
	''' </summary>
	Private Function GetDoorSlabPanelWidth(ByRef oCommon As MIREVELCommon)
		Dim results As Array
		Dim result As Single = 0
		Dim tempValue As String = ""
		Dim tempFloatvalue As Single = 0
		Try
			If Not (oCommon Is Nothing) Then
				For Each oWindowSet As Windowset In oCommon.WindowSets
					For Each oRow As AWindow In oWindowSet.Windows
						If Not oRow.ProductType = ProductTypes.Sidelite Then

							' Slab Call Width is preferred; slider types otherwise read Call Width
							' directly, and other types read it only when it has a current answer.
							If Not (oRow.Dimensions("Slab Call Width") Is Nothing) Then
								tempValue = oRow.Dimensions("Slab Call Width").CurrentAnswer.BackendName
								tempFloatvalue = oRow.Dimensions("Slab Call Width").Value
							ElseIf oRow.ProductType = ProductTypes.SlidingDoor _
							Or oRow.ProductType = ProductTypes.BayerDoor _
							Or oRow.ProductType = ProductTypes.GlassSwingPatioDoor _
							Or oRow.ProductType = ProductTypes.SecurityDoor Then
								tempValue = oRow.Dimensions("Call Width").CurrentAnswer.BackendName
								tempFloatvalue = oRow.Dimensions("Call Width").Value
							ElseIf Not (oRow.Dimensions("Call Width") Is Nothing) AndAlso Not (oRow.Dimensions("Call Width").CurrentAnswer Is Nothing) Then
								tempValue = oRow.Dimensions("Call Width").CurrentAnswer.BackendName
								tempFloatvalue = oRow.Dimensions("Call Width").Value
							End If

							If Not tempValue Is Nothing Then

								' A call value of -1 or less derives the panel from the frame
								' width. For example, a 71.875 sliding frame gives (71.875 + 1/8)
								' / 2 = 36, then 36 - 1 3/8 - 1/4 = 34.375.
								If tempFloatvalue <= -1 Then
									result = oRow.Dimensions("Frame Width").Value

									If oRow.ProductType = ProductTypes.SlidingDoor OrElse oRow.ProductType = ProductTypes.ScreenBifoldPatioDoor Then
										result = ((result + (1.0F / 8)) / 2)
									ElseIf oRow.ProductType = ProductTypes.BayerDoor OrElse oRow.ProductType = ProductTypes.MultiSlidingDoor Then
										result = ((result + (1.0F / 4)) / 3)
									ElseIf oRow.ProductType = ProductTypes.GlassSwingPatioDoor OrElse oRow.ProductType = ProductTypes.MultiFoldDoor Then
										result = ((result + (3.0F / 8)) / 4)
									End If

									result = result - (1 + (3.0F / 8)) - (1.0F / 4)
									Dim Frame_Thicknessvalue As String = CSSharedFunctions.GetAnswerBackendName(oRow, "Frame", "Frame Thickness")
									' Thicker frames take a further deduction that depends on
									' configuration: 1/2 or 1/4 for 1 1/2, and 7/8 or 7/16 for 1
									' 5/8. TriplexFixed gets none.
									If Frame_Thicknessvalue.Contains("1 1/2") Then
										If oRow.ProductConfiguration = ProductConfigurations.SingleCasement Then
											result = result - (1.0F / 2)
										ElseIf oRow.ProductConfiguration = ProductConfigurations.TriplexCenterCasement Then
											result = result - (1.0F / 4)
										ElseIf oRow.ProductConfiguration = ProductConfigurations.TriplexFixed Then

										End If
									ElseIf Frame_Thicknessvalue.Contains("1 5/8") Then
										If oRow.ProductConfiguration = ProductConfigurations.SingleCasement Then
											result = result - (7.0F / 8)
										ElseIf oRow.ProductConfiguration = ProductConfigurations.TriplexCenterCasement Then
											result = result - (7.0F / 16)
										ElseIf oRow.ProductConfiguration = ProductConfigurations.TriplexFixed Then

										End If
									End If
								Else


									' Otherwise the size is read with Val from the backend text
									' before the first double quote; text containing a hyphen
									' gives 0.
									results = tempValue.Split(CChar(Chr(34)))

									If results.Length > 0 Then
										If results(0).ToString.Contains("-") Then
											result = 0
										Else
											result = Val(results(0))
										End If
									End If


									' Sizes 29 and 35 lose 1, sizes 14 and 12 lose 1/8, and all
									' others lose 1/4. For example, 36 becomes 35.75.
									If result = 29 Or result = 35 Then
										result -= 1
									ElseIf result = 14 Or result = 12 Then
										result = result - 1 / 8
									Else
										result = result - 1.0F / 4

										' Slider types with a nonzero call value take the width
										' from GetSliderPanelWidth; if that throws, they divide
										' the call value across their panels with the per-type
										' gap.
										If (oRow.ProductType = ProductTypes.SlidingDoor Or _
								 oRow.ProductType = ProductTypes.BayerDoor Or _
								 oRow.ProductType = ProductTypes.GlassSwingPatioDoor Or _
								 oRow.ProductType = ProductTypes.SecurityDoor) AndAlso tempFloatvalue <> 0 Then
											result = tempFloatvalue
											Try
												result = CSSharedFunctions.GetSliderPanelWidth(oRow)
											Catch ex As Exception
												If oRow.ProductType = ProductTypes.SlidingDoor Then
													result = ((result + (1.0F / 8)) / 2)
												ElseIf oRow.ProductType = ProductTypes.BayerDoor Then
													result = ((result + (1.0F / 4)) / 3)
												ElseIf oRow.ProductType = ProductTypes.GlassSwingPatioDoor Then
													result = ((result + (3.0F / 8)) / 4)
												End If
											End Try
										End If
									End If
								End If
							End If
						End If
					Next
				Next
			End If
		Catch ex As Exception

		End Try

		Return result
	End Function

	''' <summary>
	''' Sidelite counterpart of GetDoorSlabPanelWidth; like it, the last sidelite processed sets the
	''' result.
	''' </summary>
	Private Function GetSidelitePanelWidth(ByRef oCommon As MIREVELCommon)
		Dim results As Array
		Dim result As Single = 0
		Dim tempValue As String = ""
		Dim tempFloatvalue As Single = 0
		If Not (oCommon Is Nothing) AndAlso Not (oCommon.WindowSets Is Nothing) Then
			For Each oWindowSet As Windowset In oCommon.WindowSets
				If Not (oWindowSet.Windows Is Nothing) Then
					For Each oRow As AWindow In oWindowSet.Windows
						If oRow.ProductType = ProductTypes.Sidelite Then
							If Not (oRow.Dimensions("Sidelite Width") Is Nothing) Then
								tempValue = oRow.Dimensions("Sidelite Width").CurrentAnswer.BackendName
								tempFloatvalue = oRow.Dimensions("Sidelite Width").Value
							ElseIf Not (oRow.Dimensions("Call Width") Is Nothing) Then
								tempValue = oRow.Dimensions("Call Width").CurrentAnswer.BackendName
								tempFloatvalue = oRow.Dimensions("Call Width").Value
							End If

							If Not tempValue Is Nothing Then
								If tempFloatvalue <= -1 Then
									results = tempValue.Split(CChar(Chr(34)))

									result = oRow.Dimensions("Frame Width").Value

									' A molding width of 1 3/8 by default, 1 5/8 for 1 1/2 frames
									' and 1 3/4 for 1 5/8 frames is taken off the frame width;
									' hinges on the sidelite take off another 1/8.
									Dim Moldingwidth As Single = (1.0F + 3.0F / 8)

									Dim oQG As QuestionGroup = oRow.QuestionGroups("Frame")
									If Not (oQG Is Nothing) Then
										Dim oQFrameThickness As Question = oQG.Questions("Frame Thickness")
										If Not (oQFrameThickness Is Nothing) AndAlso Not (oQFrameThickness.CurrentAnswer Is Nothing) AndAlso Not (oQFrameThickness.CurrentAnswerBackendName Is Nothing) Then
											If oQFrameThickness.CurrentAnswerBackendName.Contains("1 1/2") Then

												Moldingwidth = 1.0F + 5 / 8
											ElseIf oQFrameThickness.CurrentAnswerBackendName.Contains("1 5/8") Then
												Moldingwidth = 1 + (3 / 4.0F)
											End If
										End If
									End If
									result = result - Moldingwidth

									Dim oQGHardware As QuestionGroup = oRow.QuestionGroups("Hardware")
									If Not (oQGHardware Is Nothing) Then
										Dim oQhinge As Question = oQGHardware.Questions("Hinges on Sidelite")
										If Not (oQhinge Is Nothing) AndAlso Not (oQhinge.CurrentAnswer Is Nothing) AndAlso Not (oQhinge.CurrentAnswerBackendName Is Nothing) Then
											If oQhinge.CurrentAnswerBackendName.Contains("Hinges on Sidelite") Then

												result = result - (1.0F / 8)
											End If
										End If
									End If
								Else

									' Standard sizes use the same deductions as
									' getHingeDoor_StandardPanelWidth, but the parse is done with
									' CSng outside any Try.
									results = tempValue.Split(CChar(Chr(34)))
									result = CSng(results(0))


									If result = 29 Or result = 35 Then
										result -= 1
									ElseIf result = 14 Or result = 12 Then
										result = result - 1.0F / 8
									Else
										result = result - 1.0F / 4
									End If

								End If

							End If

						End If
					Next
				End If
			Next
		End If

		Return result
	End Function

	''' <summary>
	''' Door slab width for hinge-style doors, taken from the first non-sidelite, defined window
	''' that gives a positive result. Exit For leaves only the inner loop, so a qualifying window in
	''' a later windowset can still replace the result.
	''' </summary>
	Private Function GetHingeDoor_DoorSlabPanelWidth(ByRef oCommon As MIREVELCommon) As Single
		Dim result As Single = 0
		Dim tempValue As String = ""
		Dim tempFloatvalue As Single = 0

		Try

			If Not (oCommon Is Nothing) AndAlso Not (oCommon.WindowSets Is Nothing) Then
				For Each oWindowSet As Windowset In oCommon.WindowSets
					For Each oRow As AWindow In oWindowSet.Windows
						If oRow.ProductType <> ProductTypes.Sidelite AndAlso oRow.ProductType <> ProductTypes.Undefined Then

							' Slab Call Width is tried first; an empty backend name falls back to
							' Call Width.
							tempValue = CSSharedFunctions.GetDimensionAnswerBackendName(oRow, "Slab Call Width")
							tempFloatvalue = CSSharedFunctions.GetDimensionAnswerFloatValue(oRow, "Slab Call Width")
							If tempValue = "" Then
								tempValue = CSSharedFunctions.GetDimensionAnswerBackendName(oRow, "Call Width")
								tempFloatvalue = CSSharedFunctions.GetDimensionAnswerFloatValue(oRow, "Call Width")
							End If

							If tempValue <> "" Then

								If tempFloatvalue <= -1 Then

									result = oRow.Dimensions("Frame Width").Value

									' Jamb deduction by frame thickness: 1 1/4 uses postAdj, 1 1/2
									' uses jambAdj_112, 1 5/8 uses jambAdj_158, and any other
									' thickness gives 0.
									Dim jambAdjustment As Single
									Dim frameThickness As String = CSSharedFunctions.GetAnswerBackendName(CType(oRow, Window), "Frame", "Frame Thickness")

									If frameThickness.Contains("1 1/4") Then

										jambAdjustment = postAdj
									ElseIf frameThickness.Contains("1 1/2") Then
										jambAdjustment = jambAdj_112
									ElseIf frameThickness.Contains("1 5/8") Then
										jambAdjustment = jambAdj_158
									End If

									' Product types that are not listed keep 0 panels, so the
									' result ends up 0.
									Dim numberOfPanels As Integer = 0

									Select Case oRow.ProductType
										Case ProductTypes.HingedDoor
											numberOfPanels = 1
										Case ProductTypes.GlassBifoldPatioDoor, ProductTypes.ScreenSwingPatioDoor, ProductTypes.ScreenBifoldPatioDoor
											numberOfPanels = 2
										Case ProductTypes.MultiSlidingDoor
											numberOfPanels = 3
										Case ProductTypes.MultiFoldDoor
											numberOfPanels = 4
									End Select

									Dim numberOfHinges As Integer = 0

									' A TriplexCenterCasement has one hinge post and a
									' TriplexFixed has two; other configurations have none, so
									' both jambs are deducted.
									Select Case oRow.ProductConfiguration
										Case ProductConfigurations.TriplexCenterCasement
											numberOfHinges = 1
										Case ProductConfigurations.TriplexFixed
											numberOfHinges = 2
									End Select

									' Width = frame - (2 - hinges) × jamb - hinges × post -
									' (panels - 1) × 2 × post - reveal - panels × hinge, divided
									' by panels. For example, a single hinged door at 38 with 1
									' 1/2 jambs gives 38 - 1.875 - 0.125 - 0.125 = 35.875.
									result -= (2 - numberOfHinges) * jambAdjustment

									' post
									result -= numberOfHinges * postAdj

									' past post to hinges
									result -= (numberOfPanels - 1) * 2 * postAdj

									' reveal
									result -= hingeAdj

									' hinge
									result -= numberOfPanels * hingeAdj

									' average
									If numberOfPanels Then
										' The average across panels; a panel count of 0 gives a
										' result of 0.
										result /= numberOfPanels
									Else
										result = 0
									End If
								Else
									' Standard sizes come from the number in the backend name.
									result = getHingeDoor_StandardPanelWidth(tempValue)
								End If

								If result > 0 Then
									Exit For
								End If
							End If
						End If
					Next
				Next
			End If
		Catch ex As Exception

		End Try


		Return result
	End Function

	''' <summary>
	''' Sidelite panel width from the first sidelite giving a positive result, reading Sidelite
	''' Width before Call Width. Exit For again ends only the current windowset's scan.
	''' </summary>
	Private Function GetHingeDoor_SidelitePanelWidth(ByRef oCommon As MIREVELCommon) As Single
		Dim result As Single = 0
		Dim tempValue As String = ""
		Dim tempFloatvalue As Single = 0

		Try
			If Not (oCommon Is Nothing) AndAlso Not (oCommon.WindowSets Is Nothing) Then
				For Each oWindowSet As Windowset In oCommon.WindowSets
					If Not (oWindowSet.Windows Is Nothing) Then
						For Each oRow As AWindow In oWindowSet.Windows
							If oRow.ProductType = ProductTypes.Sidelite Then


								tempValue = CSSharedFunctions.GetDimensionAnswerBackendName(oRow, "Sidelite Width")
								tempFloatvalue = CSSharedFunctions.GetDimensionAnswerFloatValue(oRow, "Sidelite Width")
								If tempValue = "" Then
									tempValue = CSSharedFunctions.GetDimensionAnswerBackendName(oRow, "Call Width")
									tempFloatvalue = CSSharedFunctions.GetDimensionAnswerFloatValue(oRow, "Call Width")
								End If


								If Not tempValue Is Nothing Then
									If tempFloatvalue <= -1 Then
										result = oRow.Dimensions("Frame Width").Value

										Dim jambAdjustment As Single
										Dim frameThickness As String = CSSharedFunctions.GetAnswerBackendName(CType(oRow, Window), "Frame", "Frame Thickness")

										If frameThickness.Contains("1 1/4") Then
											jambAdjustment = postAdj
										ElseIf frameThickness.Contains("1 1/2") Then
											jambAdjustment = jambAdj_112
										ElseIf frameThickness.Contains("1 5/8") Then
											jambAdjustment = jambAdj_158
										End If


										' This local has the same value as the class constant and
										' hides it within this method.
										Dim hingeAdj As Single = 1.0F / 8 ' inside hinge adjustments


										' A base sidelite loses two jambs; otherwise one jamb and
										' one post. For example, a 14 base sidelite with 1 5/8
										' jambs gives 11.75.
										If oRow.BaseProductType = ProductTypes.Sidelite Then
											result -= 2 * jambAdjustment
										Else

											result = result - jambAdjustment - postAdj
										End If



										' reveal
										If CSSharedFunctions.GetAnswerBackendName(CType(oRow, Window), "Hardware", "Hinges on Sidelite").Contains("HINGES ON SIDELITE") Then
											' Hinges on the sidelite take off another 1/8.
											result -= hingeAdj
										End If

										' A cut slab made to order takes off 3/8 more.
										If CSSharedFunctions.GetAnswerBackendName(CType(oRow, Window), "Sidelite Panel", "Sidelite Custom Slab Made To Order").Contains("Cut Slab".ToUpper) Then
											result -= 3 / 8
										End If

									Else
										result = getHingeDoor_StandardPanelWidth(tempValue)
									End If

									If result > 0 Then
										Exit For
									End If
								End If

							End If
						Next
					End If
				Next
			End If
		Catch ex As Exception

		End Try

		Return result
	End Function

	''' <summary>
	''' Reads the number before the first double quote in the backend name and deducts by size: 29
	''' and 35 lose 1, 14 and 12 lose 1/8, others lose 1/4. For example, 36 gives 35.75 and 29 gives
	''' 28. A parse failure returns 0.
	''' </summary>
	Private Function getHingeDoor_StandardPanelWidth(ByVal strDoorBackend As String) As Single
		Dim result As Single = 0
		Try
			result = CSng(strDoorBackend.Split(""""c)(0))

			If result = 29 OrElse result = 35 Then
				result -= 1
			ElseIf result = 14 OrElse result = 12 Then
				result -= (1.0F / 8)
			Else
				result -= (1.0F / 4)
			End If

		Catch ex As Exception

		End Try

		Return result
	End Function
#End Region

#Region "Shaped Window Fill Windows Overrides"
	''' <summary>
	''' Derives each eyebrow window's radius, axes, height and short side from the set's overall
	''' radius and size. It runs only when the width, height and a visible short side are all
	''' positive.
	''' </summary>
	Public Overrides Sub FillEyebrowAboveSpringline(ByVal windowset As AWindowset)
		StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[EyebrowAboveSpringline]>")

		If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Visible Then
			Dim angleStandard As Double
			Dim dStandardB As Double

			angleStandard = Math.Atan(windowset.Width / (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))
			dStandardB = (Math.PI / 2) - (Math.Asin(Math.Sqrt((windowset.Width ^ 2) + ((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) / 2 / windowset.Dimensions("Overall Frame Radius").Value))

			Dim OSH_Width As Double = windowset.Dimensions("Overall Frame Radius").Value * Math.Sin(dStandardB - angleStandard)
			Dim OSH_Height As Double = windowset.Dimensions("Overall Frame Radius").Value * Math.Cos(dStandardB - angleStandard) - windowset.Height

			For Each oRow As Window In windowset.Windows
				oRow.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value
				' The Y-axis offset is the radius minus the set height; every height below is the
				' circle's height at some x minus this offset.
				oRow.Dimensions("Frame Y-Axis").Value = oRow.Dimensions("Frame Radius").Value - windowset.Height

				Select Case oRow.WindowType
					Case WindowTypes.Radius_QuarterCircle
						oRow.Dimensions("Frame Height").Value = windowset.Height
						oRow.Dimensions("Frame X-Axis").Value = oRow.Width / 2

						' A quarter circle's short side is the circle height at half its width.
						' For example, a radius of 50, a set height of 20 and a width of 40 give
						' sqrt(2500 - 400) - 30 ≈ 15.83, never less than 6.
						oRow.Dimensions("Frame Short Side").Value = Math.Sqrt((oRow.Dimensions("Frame Radius").Value ^ 2) - ((oRow.Width / 2) ^ 2)) - oRow.Dimensions("Frame Y-Axis").Value
						If oRow.Dimensions("Frame Short Side").Value < 6 Then
							oRow.Dimensions("Frame Short Side").Value = 6
						End If

					Case WindowTypes.Radius_HalfCircle
						' A half circle's X-axis is its distance from the set's center line,
						' measured on the side given by its facing.
						If oRow.Facing = FacingTypes.Outside Then
							oRow.Dimensions("Frame X-Axis").Value = (windowset.StartX + (windowset.Width / 2)) - oRow.StartX - oRow.Width
						Else
							oRow.Dimensions("Frame X-Axis").Value = (oRow.StartX - windowset.StartX - (windowset.Width / 2))
						End If
						' Frame height is taken at the X-axis and the short side at X-axis plus
						' width, with the same minimum of 6.
						oRow.Dimensions("Frame Height").Value = Math.Sqrt((oRow.Dimensions("Frame Radius").Value ^ 2) - (oRow.Dimensions("Frame X-Axis").Value ^ 2)) - oRow.Dimensions("Frame Y-Axis").Value
						oRow.Dimensions("Frame Short Side").Value = Math.Sqrt((oRow.Dimensions("Frame Radius").Value ^ 2) - ((oRow.Dimensions("Frame X-Axis").Value + oRow.Width) ^ 2)) - oRow.Dimensions("Frame Y-Axis").Value
						If oRow.Dimensions("Frame Short Side").Value < 6 Then
							oRow.Dimensions("Frame Short Side").Value = 6
						End If

				End Select
			Next

			' In grow mode, the overall short side follows the first window's short side. A Count
			' of zero is treated as False.
			If windowset.GrowSize AndAlso windowset.Windows.Count Then
				windowset.Dimensions("Overall Frame Short Side").Value = windowset.Windows(0).Dimensions("Frame Short Side").Value
			End If

		ElseIf Not WindowsetsShareVMulls(windowset) Then
			' When the guard fails and the set shares no vertical mulls with another set, every
			' mull height is set to 0.
			For Each oRowMull As Mull In windowset.Mulls
				oRowMull.Height = 0
			Next
		End If
	End Sub

#End Region
End Class
