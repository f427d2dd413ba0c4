' Configures window sets and windows for a quoting program by combining local rules with logic run
' from separately numbered library classes. Several overrides simply forward their arguments to
' RunPKLibraryClassFunction, passing a library ID and class name pair from the constant block, a
' method name and an object array. The local logic reads and writes windowset and window
' dimensions by backend name. After a width change on a bay or bow windowset, the overall,
' flanker, center or unit widths and the projection are recalculated. Each window's new Frame
' Width is then passed through the Before, DimensionChangeLogic and After sequence. The remaining
' methods set venting-frame visibility and filter standard-size answers by WSID.
Imports System.Math
Imports System.DBNull
Imports ZALDETIA.CommonLibrary
Imports System.ComponentModel
Imports System

Public Partial Class Library
	Inherits VSALibrary

#Region "PKLIBRARY IDS"
	'DO NOT CHANGE THESE NUMBERS!
	Private Const PKLib_CustomSharedFunctionsLibraryID As Integer = 200
	Private Const PKLib_CustomSharedFunctionsLibraryName As String = "CS_SharedFunctions"
	Private Const PKLib_CustomSharedFunctionsLibraryClassName As String = "CSSharedFunctions"

	' Setup Tab Logic
	Private Const PKLib_InitialSetupLibraryID As Integer = 205
	''' <summary>
	''' Each group pairs a numeric library ID with the class name that RunPKLibraryClassFunction
	''' loads. This pair serves both FromTouchQuoteFilterWindowsets and GrilleAppInitialize.
	''' </summary>
	Private Const PKLib_InitialSetupLibraryClassName As String = "WindowsetInitialSetup"

	' Question Filtering Logic
	Private Const PKLib_QuestionFilteringLibraryID As Integer = 210
	Private Const PKLib_QuestionFilteringLibraryClassName As String = "WindowQuestionFiltering"

	' Dimension Logic
	Private Const PKLib_DimensionLogicLibraryID As Integer = 215
	''' <summary>
	''' Used by GetWindowCallSizesForGrid to reach the dimension library.
	''' </summary>
	Private Const PKLib_DimensionLogicLibraryClassName As String = "WindowDimensionLogic"

	' Drawing Logic
	Private Const PKLib_DrawingLogicLibraryID As Integer = 220
	Private Const PKLib_DrawingLogicLibraryClassName As String = "WindowDrawing"

	' Limitations Logic
	Public Const PKLib_LimitationsLibraryID As Integer = 225
	''' <summary>
	''' The groups from here on are Public, so other code can name these libraries too.
	''' </summary>
	Public Const PKLib_LimitationsLibraryClassName As String = "CalcLimitations"

	' Description Logic
	Public Const PKLib_DescriptionLibraryID As Integer = 230
	Public Const PKLib_DescriptionLibraryClassName As String = "Description"

	' Pricing Logic
	Public Const PKLib_PricingLibraryID As Integer = 235
	Public Const PKLib_PricingLibraryClassName As String = "Pricing"

	' Bill Of Materials Logic
	Public Const PKLib_BillOfMaterialsLibraryID As Integer = 240
	Public Const PKLib_BillOfMaterialsLibraryClassName As String = "BillOfMaterials"

	' Unit Testing Logic
	Public Const PKLib_UnitTestingLibraryID As Integer = 250
	Public Const PKLib_UnitTestingLibraryClassName As String = "UnitTest"

#End Region

#Region "Resource File and Private Fields"
	'put your local variables here
	'use class constants for literals that should be translated
#End Region

#Region "Constants"
	'reference these constants when translating strings in your classes
	'using the same class constants to store literal definitions below
#End Region

#Region "Sub New"
	Public Sub New()
		MyBase.New()
	End Sub
#End Region

	''' <summary>
	''' The lookup key is built only from the windowset's WSID, with "-" for the width and height
	''' lists. Every window in the set therefore receives the same attribute-2 description.
	''' </summary>
	Public Sub CSSetWindowShortDescription(ByVal windowset As AWindowset)
		Dim WSIDList As String = "-"
		Dim NumberWideList As String = "-"
		Dim NumberHighList As String = "-"
		Dim ShortDescAttrID As String = "2"
		Dim w As Window
		For Each w In windowset.Windows
			WSIDList = "WSID " & windowset.WSID
			Dim ShortDesc As String = windowset.LookupAttribute(ShortDescAttrID, WSIDList, _
			NumberWideList, NumberHighList)
			' Len of Nothing is 0 in Visual Basic, so an empty or missing lookup leaves the
			' window's existing short description unchanged.
			If Len(ShortDesc) > 0 Then
				w.ShortDescription = ShortDesc
			End If
		Next ' w
	End Sub

	''' <summary>
	''' Has no local logic and no return value; the parameters object is the only argument passed
	''' on.
	''' </summary>
	Public Overrides Sub FromTouchQuoteFilterWindowsets(ByVal inputParams As FromTouchQuoteFilterWindowsetsParameters)
		RunPKLibraryClassFunction( _
			PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
			"FromTouchQuoteFilterWindowsets", _
			New Object() {inputParams})
	End Sub

	''' <summary>
	''' Returns whatever the dimension library's GetWindowCallSizesForGrid produces for the given
	''' windows.
	''' </summary>
	Public Overrides Function GetWindowCallSizesForGrid(ByVal windows As WindowList) As WindowCallSizeAnswerDictionary
		Return RunPKLibraryClassFunction( _
		PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
		"GetWindowCallSizesForGrid", _
		New Object() {windows})
	End Function

#Region "CoTemp"

#Region "Dimension Change Events"
	Public Sub CSBeforeWindowSetDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

	End Sub

	''' <summary>
	''' Only bay and bow windowsets are recalculated; other windowsets pass through untouched.
	''' Values not set by a case stay at the Single default of 0.
	''' </summary>
	Public Sub CSAfterWindowSetDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

		Dim CenterWidth As Single
		Dim MullWidth As Single
		Dim FrameWidth As Single
		Dim OverallFrameWidth As Single
		Dim AllCenterWidths As Single()
		Dim CenterOpeningWidth As Single
		Dim FlankerOpeningWidth As Single
		Dim ProjectionAtFW As Single
		Dim FrameAdjustment As Single
		Dim i As Integer
		Dim j As Integer
		Dim m As Mull
		Dim w As Window
		Dim TotalWindowOpenings As Single
		Dim AngleOfDeflection As Single
		Dim UnitWidth As Single
		Dim ArcLength As Single
		Dim CalculatedWidths As Single
		Dim AvailableOpenings As Single

		' One slot per window across, indexed from 0. It is filled only in the bow cases and read
		' when windows are written back.
		ReDim AllCenterWidths(0 To windowset.NumberWide - 1)
		' Mull widths are subtracted from overall width to leave the total space available for
		' window openings.
		For Each m In windowset.mulls
			MullWidth = MullWidth + m.Width
		Next m
		' If the windowset has no Angle Of Deflection dimension, the angle stays 0 for every
		' calculation below.
		If Not IsNothing(windowset.Dimensions("Angle Of Deflection")) Then
			AngleOfDeflection = windowset.Dimensions("Angle Of Deflection").Value
		End If
		If IsBay(windowset) Then
			If Not IsNothing(windowset.Dimensions("Angle Of Deflection")) Then
				AngleOfDeflection = windowset.Dimensions("Angle Of Deflection").Value
			End If
			' A bay has two end flankers and NumberWide - 2 center windows. The divisions by
			' NumberWide - 2 therefore expect at least three windows across.
			Select Case NewDimension.BackendName

				Case "Overall Frame Width"
					OverallFrameWidth = NewDimension.Value
					TotalWindowOpenings = OverallFrameWidth - MullWidth
					' Centers share half of the openings and the flankers split the rest. Openings
					' 100 with 3 wide give center 50 and flankers 25 each; with 4 wide they give
					' centers 25 each and flankers 25.
					CenterWidth = TotalWindowOpenings / 2 / (windowset.NumberWide - 2)
					CenterOpeningWidth = CenterWidth
					FlankerOpeningWidth = (TotalWindowOpenings - CenterWidth * (windowset.NumberWide - 2)) / 2
					' The flanker opening is converted to a frame width at the deflection angle,
					' and projection is derived from that frame width.
					FrameWidth = GetFrameWidthFromOpeningWidth(AngleOfDeflection, FlankerOpeningWidth - FrameAdjustment)
					ProjectionAtFW = GetProjectionFromFrameWidth(AngleOfDeflection, FrameWidth + FrameAdjustment)

				' With GrowSize on, the center is kept and the overall width grows to fit.
				' Otherwise the overall width is kept and the center absorbs the change: overall
				' 120, no mulls, 3 wide and flanker opening 30 give center 60.
				Case "Flanker Width"
					FrameWidth = NewDimension.Value
					FlankerOpeningWidth = GetOpeningWidthFromFrameWidth(AngleOfDeflection, FrameWidth + FrameAdjustment)
					If windowset.GrowSize Then
						If Not IsNothing(windowset.Dimensions("Center Width")) Then
							CenterWidth = windowset.Dimensions("Center Width").Value
						End If
						CenterOpeningWidth = CenterWidth
						TotalWindowOpenings = FlankerOpeningWidth * 2 + CenterOpeningWidth * (windowset.NumberWide - 2)
						OverallFrameWidth = TotalWindowOpenings + MullWidth
					Else
						If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
							OverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value
						End If
						TotalWindowOpenings = OverallFrameWidth - MullWidth
						CenterWidth = (TotalWindowOpenings - FlankerOpeningWidth * 2) / (windowset.NumberWide - 2)
						CenterOpeningWidth = CenterWidth
					End If
					ProjectionAtFW = GetProjectionFromFrameWidth(AngleOfDeflection, FrameWidth + FrameAdjustment)

				' Mirrors the flanker case: a fixed center either grows the overall width
				' (GrowSize) or leaves the flankers to take up the remaining openings.
				Case "Center Width"
					CenterWidth = NewDimension.Value
					CenterOpeningWidth = CenterWidth
					If windowset.GrowSize Then
						If Not IsNothing(windowset.Dimensions("Flanker Width")) Then
							FrameWidth = windowset.Dimensions("Flanker Width").Value
						End If
						FlankerOpeningWidth = GetOpeningWidthFromFrameWidth(AngleOfDeflection, FrameWidth + FrameAdjustment)
						TotalWindowOpenings = FlankerOpeningWidth * 2 + CenterOpeningWidth * (windowset.NumberWide - 2)
						OverallFrameWidth = TotalWindowOpenings + MullWidth
					Else
						If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
							OverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value
						End If
						TotalWindowOpenings = OverallFrameWidth - MullWidth
						FlankerOpeningWidth = (TotalWindowOpenings - CenterOpeningWidth * (windowset.NumberWide - 2)) / 2
						FrameWidth = GetFrameWidthFromOpeningWidth(AngleOfDeflection, FlankerOpeningWidth - FrameAdjustment)
					End If
					ProjectionAtFW = GetProjectionFromFrameWidth(AngleOfDeflection, FrameWidth + FrameAdjustment)

				' A positive standard value is copied to both Flanker Width and Center Width
				' first, and all other values are then derived from them. This case reads both
				' dimensions without a null check, so they must exist.
				Case "Standard Widths"
					If NewDimension.Value > 0 Then
						windowset.Dimensions("Flanker Width").Value = NewDimension.Value
						windowset.Dimensions("Center Width").Value = NewDimension.Value
					End If
					FrameWidth = windowset.Dimensions("Flanker Width").Value
					FlankerOpeningWidth = GetOpeningWidthFromFrameWidth(AngleOfDeflection, FrameWidth)
					CenterWidth = windowset.Dimensions("Center Width").Value
					CenterOpeningWidth = CenterWidth
					ProjectionAtFW = GetProjectionFromFrameWidth(AngleOfDeflection, FrameWidth)
					TotalWindowOpenings = FlankerOpeningWidth * 2 + CenterOpeningWidth * (windowset.NumberWide - 2)
					OverallFrameWidth = TotalWindowOpenings + MullWidth

				' Overall width and flanker frame width are held, and only the center width is
				' recomputed from what remains.
				Case Else
					'Assume the user has selected any other parameter to change on
					If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
						OverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value
					End If
					TotalWindowOpenings = OverallFrameWidth - MullWidth
					If Not IsNothing(windowset.Dimensions("Flanker Width")) Then
						FrameWidth = windowset.Dimensions("Flanker Width").Value
					End If
					ProjectionAtFW = GetProjectionFromFrameWidth(AngleOfDeflection, FrameWidth + FrameAdjustment)
					FlankerOpeningWidth = GetOpeningWidthFromFrameWidth(AngleOfDeflection, FrameWidth + FrameAdjustment)
					CenterWidth = (TotalWindowOpenings - (FlankerOpeningWidth * 2)) / (windowset.NumberWide - 2)
					CenterOpeningWidth = CenterWidth

			End Select
			' Each result is written back only where the windowset actually has that dimension.
			If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then windowset.Dimensions("Overall Frame Width").Value = OverallFrameWidth
			If Not IsNothing(windowset.Dimensions("Flanker Width")) Then windowset.Dimensions("Flanker Width").Value = FrameWidth
			If Not IsNothing(windowset.Dimensions("Center Width")) Then windowset.Dimensions("Center Width").Value = CenterWidth
			If Not IsNothing(windowset.Dimensions("Projection")) Then windowset.Dimensions("Projection").Value = ProjectionAtFW

			' The first and last windows, compared by reference, are flankers and get
			' FlankerOpeningWidth; every other window gets CenterOpeningWidth. Each one then runs
			' the full per-window change sequence with the same dimension as new and old.
			For Each w In windowset.Windows
				If w Is windowset.Windows(0) Or w Is windowset.Windows(windowset.Windows.Count - 1) Then
					If Not IsNothing(w.Dimensions("Frame Width")) Then
						w.Dimensions("Frame Width").Value = FlankerOpeningWidth
						BeforeWindowDimensionChangeLogic(w.Dimensions("Frame Width"), w.Dimensions("Frame Width"), w)
						w.DimensionChangeLogic(w.Dimensions("Frame Width"), w.Dimensions("Frame Width"))
						AfterWindowDimensionChangeLogic(w.Dimensions("Frame Width"), w.Dimensions("Frame Width"), w)
					End If
				Else
					If Not IsNothing(w.Dimensions("Frame Width")) Then
						w.Dimensions("Frame Width").Value = CenterOpeningWidth
						BeforeWindowDimensionChangeLogic(w.Dimensions("Frame Width"), w.Dimensions("Frame Width"), w)
						w.DimensionChangeLogic(w.Dimensions("Frame Width"), w.Dimensions("Frame Width"))
						AfterWindowDimensionChangeLogic(w.Dimensions("Frame Width"), w.Dimensions("Frame Width"), w)
					End If
				End If
			Next ' w
		ElseIf IsBow(windowset) Then
			' In a bow, each window is deflected by a multiple of the angle that grows with its
			' distance from the middle.
			Select Case NewDimension.BackendName

				Case "Overall Frame Width"
					OverallFrameWidth = NewDimension.Value
					TotalWindowOpenings = OverallFrameWidth - MullWidth
					'Determine the arc length from the overall frame width
					ArcLength = GeneralMath.Round(CSng((TotalWindowOpenings - Sin(DegreesToRadians(AngleOfDeflection * (windowset.NumberWide - 1) / 2)) * 2) / 2 / Sin(DegreesToRadians((AngleOfDeflection * (windowset.NumberWide) / 2)))), 0.001, GeneralMath.RoundDirection.Up)
					' A single unit width is derived from the arc length and the deflection angle,
					' also rounded up to 0.001.
					UnitWidth = GeneralMath.Round(CSng(Sin(DegreesToRadians(AngleOfDeflection)) * ArcLength / Cos(DegreesToRadians(AngleOfDeflection / 2))), 0.001, GeneralMath.RoundDirection.Up)

					'Determine the total width of all of the windows
					CalculatedWidths = 0
					' Because Mod binds looser than /, the test is true for an even count. Angle
					' multipliers run symmetrically: 4 wide gives 2,1,1,2. For 5 wide, positions
					' 1,2,4,5 get 2,1,1,2 and the middle window keeps UnitWidth unchanged.
					For j = 1 To windowset.NumberWide
						If windowset.NumberWide / 2 Mod 1 = 0 Then
							If j < (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(j - 1) = GetOpeningWidthFromFrameWidth((Abs(windowset.NumberWide / 2 + 0.5 - 0.5 - j) + 1) * AngleOfDeflection, UnitWidth)
							ElseIf j > (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(j - 1) = GetOpeningWidthFromFrameWidth((Abs(windowset.NumberWide / 2 + 0.5 + 0.5 - j) + 1) * AngleOfDeflection, UnitWidth)
							Else
								AllCenterWidths(j - 1) = UnitWidth
							End If
						Else
							If j < (windowset.NumberWide / 2) And j <> (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(j - 1) = GetOpeningWidthFromFrameWidth((Abs(windowset.NumberWide / 2 - 0.5 - j) + 1) * AngleOfDeflection, UnitWidth)
							ElseIf j > (windowset.NumberWide / 2) And j <> (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(j - 1) = GetOpeningWidthFromFrameWidth(Abs(windowset.NumberWide / 2 + 0.5 - j) * AngleOfDeflection, UnitWidth)
							Else
								AllCenterWidths(j - 1) = UnitWidth
							End If
						End If
						' The raw widths are summed so they can be scaled to the space actually
						' available.
						CalculatedWidths += AllCenterWidths(j - 1)
					Next j
					' Each width is scaled by available/calculated. Raw widths 10, 12, 10 (sum 32)
					' with 64 available become 20, 24, 20.
					AvailableOpenings = TotalWindowOpenings
					TotalWindowOpenings = 0
					For i = 0 To UBound(AllCenterWidths)
						AllCenterWidths(i) = AllCenterWidths(i) / CalculatedWidths * AvailableOpenings
						TotalWindowOpenings += AllCenterWidths(i)
					Next
					' The unit width shown to the user is re-derived from the scaled outermost
					' window at the outermost window's accumulated angle.
					UnitWidth = GetFrameWidthFromOpeningWidth(AngleOfDeflection * (windowset.NumberWide - 1) / 2, AllCenterWidths(0))
					OverallFrameWidth = TotalWindowOpenings + MullWidth

				' A positive Standard Widths value is copied into Unit Widths, which must exist.
				' Either way UnitWidth is the changed dimension's own value, and the per-position
				' widths are built as above but without scaling.
				Case "Unit Widths", "Standard Widths"
					If NewDimension.BackendName = "Standard Widths" Then
						If NewDimension.Value > 0 Then
							windowset.Dimensions("Unit Widths").Value = NewDimension.Value
						End If
					End If
					UnitWidth = NewDimension.Value
					For i = 1 To windowset.NumberWide
						If windowset.NumberWide / 2 Mod 1 = 0 Then
							If i < (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(i - 1) = GetOpeningWidthFromFrameWidth((Abs(windowset.NumberWide / 2 + 0.5 - 0.5 - i) + 1) * AngleOfDeflection, UnitWidth)
							ElseIf i > (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(i - 1) = GetOpeningWidthFromFrameWidth((Abs(windowset.NumberWide / 2 + 0.5 + 0.5 - i) + 1) * AngleOfDeflection, UnitWidth)
							Else
								AllCenterWidths(i - 1) = UnitWidth
							End If
						Else
							If i < (windowset.NumberWide / 2) And i <> (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(i - 1) = GetOpeningWidthFromFrameWidth((Abs(windowset.NumberWide / 2 - 0.5 - i) + 1) * AngleOfDeflection, UnitWidth)
							ElseIf i > (windowset.NumberWide / 2) And i <> (windowset.NumberWide / 2 + 0.5) Then
								AllCenterWidths(i - 1) = GetOpeningWidthFromFrameWidth(Abs(windowset.NumberWide / 2 + 0.5 - i) * AngleOfDeflection, UnitWidth)
							Else
								AllCenterWidths(i - 1) = UnitWidth
							End If
						End If
						TotalWindowOpenings = TotalWindowOpenings + AllCenterWidths(i - 1)
					Next i
					OverallFrameWidth = TotalWindowOpenings + MullWidth

				' Nothing is recalculated here. UnitWidth, OverallFrameWidth and the per-window
				' widths stay 0, so the > 0 guards below skip writing them.
				Case "Angle Of Deflection"

			End Select

			' Projection is a fixed function of UnitWidth for 3 to 6 windows wide. Any other count
			' leaves it at 0, so it is not written back.
			Select Case windowset.NumberWide
				Case 3
					ProjectionAtFW = (UnitWidth + 0.369) * 0.19081
				Case 4
					ProjectionAtFW = (UnitWidth + 0.369) * 0.28401 + _
					(UnitWidth + 0.738) * 0.09584
				Case 5
					ProjectionAtFW = (UnitWidth + 0.369) * 0.37461 + _
					(UnitWidth + 0.738) * 0.19081
				Case 6
					ProjectionAtFW = (UnitWidth + 0.369) * 0.46175 + _
					(UnitWidth + 0.738) * 0.28401 + _
					 (UnitWidth + 0.738) * 0.09584
			End Select
			' Only the four bow cases write results. The > 0 checks keep uncalculated zeros from
			' overwriting existing dimension values.
			Select Case NewDimension.BackendName
				Case "Overall Frame Width", "Unit Widths", "Angle Of Deflection", "Standard Widths"
					If Not IsNothing(windowset.Dimensions("Overall Frame Width")) And OverallFrameWidth > 0 Then windowset.Dimensions("Overall Frame Width").Value = OverallFrameWidth
					If Not IsNothing(windowset.Dimensions("Unit Widths")) And UnitWidth > 0 Then windowset.Dimensions("Unit Widths").Value = UnitWidth
					If Not IsNothing(windowset.Dimensions("Projection")) And ProjectionAtFW > 0 Then windowset.Dimensions("Projection").Value = ProjectionAtFW
					' Windows are indexed into AllCenterWidths, so the window count must not
					' exceed NumberWide. Each window with a positive width must also have a Frame
					' Width dimension.
					For i = 0 To windowset.Windows.Count - 1
						If AllCenterWidths(i) > 0 Then
							windowset.Windows(i).Dimensions("Frame Width").Value = AllCenterWidths(i)
							BeforeWindowDimensionChangeLogic(windowset.Windows(i).Dimensions("Frame Width"), windowset.Windows(i).Dimensions("Frame Width"), windowset.Windows(i))
							windowset.Windows(i).DimensionChangeLogic(windowset.Windows(i).Dimensions("Frame Width"), windowset.Windows(i).Dimensions("Frame Width"))
							AfterWindowDimensionChangeLogic(windowset.Windows(i).Dimensions("Frame Width"), windowset.Windows(i).Dimensions("Frame Width"), windowset.Windows(i))
						End If
					Next
					Exit Sub
			End Select

		End If

	End Sub

	''' <summary>
	''' The short descriptions are set before ValidateWindowDimensions runs on the windowset.
	''' </summary>
	Public Sub CSBeforeWindowSetFillWindows(ByVal windowset As AWindowset)

		'see if the backend name of this window was given one, change to be short desc
		CSSetWindowShortDescription(windowset)
		ValidateWindowDimensions(windowset)

		Dim w As Window
		Dim objDimension As Dimension
		Dim oAnswer As Answer

		For Each w In windowset.Windows
			objDimension = w.Dimensions("Call Height")
			If Not IsNothing(objDimension) Then
				For Each oAnswer In objDimension.Answers
				Next
			End If
		Next
	End Sub

	Public Sub CSAfterWindowSetFillWindows(ByVal windowset As AWindowset)
	End Sub

	Public Sub CSBeforeWindowSetGrowSizeChanged(ByVal windowset As AWindowset)

	End Sub

	Public Sub CSAfterWindowSetGrowSizeChanged(ByVal windowset As AWindowset)

	End Sub

	Public Sub CSBeforeWindowDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow)
	End Sub

	''' <summary>
	''' Shows the venting dimensions as calculated values only for the four listed venting
	''' configurations and hides them as NeverDisplay otherwise. It then redraws the window and
	''' reports the change to question logic.
	''' </summary>
	Public Sub CSAfterWindowDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow)

		Dim VentingFrameProportion As Dimension
		Dim VentingFrameHeight As Dimension
		Dim objQuestion As Question


		If Not (IsNothing(window.Dimensions("Venting Frame Proportion"))) Then
			Select Case GetQuestionCurrentAnswer(window, "Unit Type", "Venting Configuration")
				Case "Single Hung", "Double Hung", "Fixed", "Operating"
					VentingFrameProportion = window.Dimensions("Venting Frame Proportion")
					If Not IsNothing(VentingFrameProportion) Then
						VentingFrameProportion.Visible = True
						VentingFrameProportion.CommonLogicValue = CommonLogicValues.calculatedNonEditable
						If VentingFrameProportion.Value > 0 Then
							' The height is the window height times the proportion, so height 60
							' at proportion 0.5 gives 30. Venting Frame Height must exist whenever
							' the proportion is positive.
							window.Dimensions("Venting Frame Height").Value = window.Height * VentingFrameProportion.Value
						End If
					End If
					VentingFrameHeight = window.Dimensions("Venting Frame Height")
					If Not IsNothing(VentingFrameHeight) Then
						VentingFrameHeight.CommonLogicValue = CommonLogicValues.calculatedNonEditable
						' The computed height is shown only when the proportion answer is Custom;
						' otherwise it stays hidden but still calculated.
						If GetDimensionCurrentAnswer(window, "Venting Frame Proportion") = "Custom" Then
							VentingFrameHeight.Visible = True
						Else
							VentingFrameHeight.Visible = False
						End If
					End If
				Case Else
					VentingFrameProportion = window.Dimensions("Venting Frame Proportion")
					If Not IsNothing(VentingFrameProportion) Then
						VentingFrameProportion.Visible = False
						VentingFrameProportion.CommonLogicValue = CommonLogicValues.NeverDisplay
					End If
					VentingFrameHeight = window.Dimensions("Venting Frame Height")
					If Not IsNothing(VentingFrameHeight) Then
						VentingFrameHeight.Visible = False
						VentingFrameHeight.CommonLogicValue = CommonLogicValues.NeverDisplay
					End If
			End Select
			VentingFrameProportion = window.Dimensions("Venting Frame Proportion")
		End If
		window.DrawMe()

		' A standalone separator question carries the changed dimension's backend name. Running it
		' through the question change sequence lets question logic react to dimension edits.
		objQuestion = New Question("Dimension Changed", QuestionTypes.separator, False, False, False)
		objQuestion.BackendName = "Dimension Changed"
		objQuestion.CurrentStringValue = NewDimension.BackendName
		BeforeWindowQuestionChangeLogic(objQuestion, objQuestion, window)
		window.QuestionChangeLogic(objQuestion, objQuestion)
		AfterWindowQuestionChangeLogic(objQuestion, objQuestion, window)

	End Sub

#End Region

#Region "WINDOWSET - AFTER_FILTER_STANDARD_SIZES"


	''' <summary>
	''' Builds one width entry and one height entry as "Dimension:list" strings, then hands them to
	''' FilterStandardSizes.
	''' </summary>
	Public Sub FilterStandardSizesSetup(ByVal window As AWindow)

		Dim sValidSizes() As String
		Dim sUnitType As String = Nothing
		Dim NumberWide As Integer

		' A missing question group or question raises an exception that is swallowed, leaving
		' sUnitType as Nothing.
		Try
			sUnitType = window.QuestionGroups("Unit Type").Questions("Operation").CurrentStringValue
		Catch
		End Try

		' A window without a parent windowset is treated as one wide with WSID 0, which shows all
		' sizes.
		If Not IsNothing(window.ParentWindowset) Then
			NumberWide = window.ParentWindowset.NumberWide
		Else
			NumberWide = 1
		End If

		Dim WSID As Integer
		If Not IsNothing(window.ParentWindowset) Then
			WSID = window.ParentWindowset.WSID
		End If

		' Index 0 holds the width filter and index 1 the height filter.
		ReDim sValidSizes(1)
		sValidSizes(0) = "Call Width:"
		sValidSizes(1) = "Call Height:"

		If WSID = 0 Then
			sValidSizes(0) += "Show All"
			sValidSizes(1) += "Show All"

		Else
			' The last three digits of the WSID pick the family: WSID 2050 falls under case 50. At
			' 2 wide, that gives "Call Width:36 2-Lite,40 2-Lite,48 2-Lite,Custom".
			Select Case WSID Mod 1000
				Case 0
					' With no unit type, nothing is appended, so both entries stay as bare
					' prefixes. FilterStandardSizes then hides every answer and shows only the
					' first.
					If (Len(sUnitType) > 0) Then
						Select Case sUnitType
							Case "Operable", "Pinned Top Sash"
								sValidSizes(0) += "18,20,24,28,30,34,Custom"
								sValidSizes(1) += "Show All"
							Case "Picture"
								sValidSizes(0) += "Show All"
								sValidSizes(1) += "Show All"
							Case "Transom"
								sValidSizes(0) += "Show All"
								sValidSizes(1) += "Show All"
							Case Else
								sValidSizes(0) += "Show All"
								sValidSizes(1) += "Show All"
						End Select
					End If
				Case 50
					Select Case NumberWide
						Case 1
							sValidSizes(0) += "15,19,20,24,28,Custom"
							sValidSizes(1) += "Show All"
						Case 2
							sValidSizes(0) += "36 2-Lite,40 2-Lite,48 2-Lite,Custom"
							sValidSizes(1) += "Show All"
						Case 3
							sValidSizes(0) += "60 3-Lite,Custom"
							sValidSizes(1) += "Show All"
						Case Else
							sValidSizes(0) += "Custom"
							sValidSizes(1) += "Show All"
					End Select
				Case Else
					sValidSizes(0) += "Show All"
					sValidSizes(1) += "Show All"
			End Select
		End If

		FilterStandardSizes(window, sValidSizes)

	End Sub


	''' <summary>
	''' Each entry has the form "Dimension:comma list" or "Dimension:Show All". Processing stops at
	''' the first empty entry.
	''' </summary>
	Public Sub FilterStandardSizes(ByVal Window As Window, ByVal ValidSizes() As String)

		Dim s As String
		Dim sId As String
		Dim sDimensionPrefix As String
		Dim PrefixPosition As Integer
		Dim oAnswer As Answer
		Dim objDimension As Dimension
		Dim VisibleSizes As Integer

		For Each s In ValidSizes
			If Len(s) = 0 Then Exit For

			sDimensionPrefix = Nothing
			PrefixPosition = 0
			'find out what dimension we are working with right now
			PrefixPosition = InStr(s, ":")
			If PrefixPosition > 0 Then
				sDimensionPrefix = Mid(s, 1, PrefixPosition)
				s = Replace(s, sDimensionPrefix, "")
				sDimensionPrefix = Replace(sDimensionPrefix, ":", "")
			End If

			objDimension = Nothing
			objDimension = Window.Dimensions(sDimensionPrefix)
			' The named dimension only gates the search. When a match is found, the answers
			' filtered belong to the first dimension in the collection whose measurement kind
			' matches "Width" or "Height" in the prefix.
			If Not IsNothing(objDimension) Then
				For Each objDimension In Window.Dimensions
					If ((InStr(sDimensionPrefix, "Width") > 0) And (objDimension.MeasurementKind = MeasurementTypes.width)) Then Exit For
					If ((InStr(sDimensionPrefix, "Height") > 0) And (objDimension.MeasurementKind = MeasurementTypes.height)) Then Exit For
				Next
			End If
			' These Exit Sub statements stop all remaining entries, not just this one, so a
			' missing Call Width dimension also skips the height filter.
			If IsNothing(objDimension) Then Exit Sub
			If Not IsNothing(objDimension) AndAlso objDimension.Answers.Count = 0 Then Exit Sub
			' Everything is hidden first, then either all answers or only the listed answer IDs
			' are shown. IDs with no matching answer are ignored.
			objDimension.Answers.HideAllAnswers()

			If (s = "Show All") Then
				objDimension.Answers.ShowAllAnswers()
			End If

			If (Len(s) > 0) Then
				If (Not (s = "Show All")) Then
					Dim SizeArray() As String = Split(s, ",")
					For Each sId In SizeArray
						oAnswer = objDimension.Answers(sId)
						If Not IsNothing(oAnswer) Then
							oAnswer.Visible = True
						End If
					Next
				End If
			End If

			VisibleSizes = 0
			For Each oAnswer In objDimension.Answers
				If oAnswer.Visible = True Then
					VisibleSizes = VisibleSizes + 1
				End If
			Next

			' if no sizes found in filter, then show first one
			If (VisibleSizes = 0) Then
				objDimension.Answers(0).Visible = True
			End If


			' If the current answer was hidden, the first visible answer becomes current. The
			' change sequence then runs so dependent logic sees the new value.
			If Not IsNothing(objDimension.CurrentAnswer) Then
				If objDimension.CurrentAnswer.Visible = False Then
					For Each oAnswer In objDimension.Answers
						If oAnswer.Visible Then
							objDimension.CurrentAnswer = oAnswer
							BeforeWindowDimensionChangeLogic(objDimension, objDimension, Window)
							Window.DimensionChangeLogic(objDimension, objDimension)
							AfterWindowDimensionChangeLogic(objDimension, objDimension, Window)
							Exit For
						End If
					Next
				End If
			End If

		Next


	End Sub

#End Region

	''' <summary>
	''' Uses reflection on its own signature to size the argument array to one slot for oGA. It
	''' forwards that array to the initial setup library's GrilleAppInitialize.
	''' </summary>
	Public Overloads Function GrilleAppInitialize(ByVal oGA As AGrilleApp) As Boolean()
		'Signitures are auto generated in .cvd, sometmes better to hard code here, too many overloads from classes
		Dim sig As System.Reflection.MethodBase
		Dim params() As System.Reflection.ParameterInfo
		Dim nOfParams As Integer
		Dim myInfo() As Object
		Dim sfName As String
		sig = System.Reflection.MethodBase.GetCurrentMethod()
		params = sig.GetParameters()
		nOfParams = params.Length  'dont really need it because we already know the signature
		' With one parameter, the bound is 0, giving a single-element array.
		ReDim myInfo(nOfParams - 1)
		sfName = sig.Name

		' Initial Setup Logic Library
		myInfo(0) = oGA
		RunPKLibraryClassFunction( _
		PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
		"GrilleAppInitialize", myInfo)

		' The library call's result is discarded, and callers always receive Nothing.
		Return Nothing
	End Function
#End Region
End Class
