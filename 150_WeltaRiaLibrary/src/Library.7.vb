' Keeps the overall dimensions of arched and polygonal windowsets consistent after one dimension
' is edited. Each handler receives the edited dimension, its previous value and the windowset,
' then reads and rewrites named entries in windowset.Dimensions and sometimes the per-window
' dimensions. An edit that breaks the shape is rejected by copying the old value back into the
' edited dimension. Helper pairs such as CSCalcRadius/CalcRadius, CSCalcSide/CalcSide and
' CSCalcHeight/CalcHeight are used with the CS variant first, falling back when it returns zero or
' less. Three handlers end with the same guard, which rejects any height edit that is not above
' the short side and any short-side edit that reaches the height.
Imports System.Math
Imports System.IO.Path
Imports ZALDETIA.CommonLibrary


Partial Public Class Library
	Inherits VSALibrary

#Region "80000200-80000400 _Dimension Logic sec_  (Paradigm Technical Implementation and Conventions 5-11-05)"

#Region "	 80000200-80000400	_Dimension Logic sec_ Photoshop Product Definitions.pdf"
	''' <summary>
	''' Handles an eyebrow arch, a circular segment sitting on straight sides, where height = short
	''' side + rise and rise is the sagitta R - Sqrt(R^2 - (W/2)^2). For example, R=50 and W=60 give
	''' Sqrt(2500-900)=40, so the rise is 10, and a height of 70 then yields a short side of 60.
	''' </summary>
	Public Sub DimensionChangeLogicEyebrowAboveSpringline(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As Windowset)

		' The radius is locked on every call whenever the windowset has one.
		If Not windowset.Dimensions("Overall Frame Radius") Is Nothing Then
			windowset.Dimensions("Overall Frame Radius").Locked = True
		End If

		Dim eyebrowheight As Single
		Dim nonzeromulls As Integer
		Dim dim1 As Dimension
		Dim win As Window

		For Each dim1 In windowset.Dimensions
			If dim1.Value > 0 Then nonzeromulls += 1
		Next

		' For a single window whose first window has a "Call Width" entry, the radius is reset
		' from GetRadiusfromWidth before the Select runs, so the width case below works with that
		' new radius.
		If windowset.Windows.Count = 1 AndAlso NewDimension.BackendName = "Overall Frame Width" Then
			If Not (windowset.Windows(0).Dimensions("Call Width") Is Nothing) Then
				windowset.Dimensions("Overall Frame Radius").Value = GetRadiusfromWidth(windowset, "Half")
			End If
		End If

		Select Case NewDimension.BackendName

			Case "Overall Frame Width"
				' If the standard radius is positive, the radius is fixed and only the sides move.
				' The height keeps priority when it exceeds the rise; otherwise a known short side
				' drives the height up to short side + rise.
				ValidateRadius(NewDimension, windowset)
				If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
					If windowset.Dimensions("Standard Radius").Value > 0 Then
						eyebrowheight = windowset.Dimensions("Overall Frame Radius").Value - (Sqrt(windowset.Dimensions("Overall Frame Radius").Value ^ 2 - (windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
						If windowset.Dimensions("Overall Frame Height").Value > eyebrowheight Then
							windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
						ElseIf windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
							windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + eyebrowheight
						End If
					End If
				Else
					' With no "Standard Radius" entry and both height and short side known, the
					' radius is derived from them instead. The CalcRadius fallback is skipped for
					' any windowset whose name contains "Casement".
					If windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
						If CSCalcRadius(windowset) > 0 Then
							windowset.Dimensions("Overall Frame Radius").Value = CSCalcRadius(windowset)
						ElseIf InStr(windowset.Name, "Casement") < 1 Then
							windowset.Dimensions("Overall Frame Radius").Value = CalcRadius(windowset, GetWindowsetShape(windowset))
						End If
					Else
						' Without a known height/short-side pair, the current radius is kept and
						' the sides are refit with the same sagitta rule used above.
						eyebrowheight = windowset.Dimensions("Overall Frame Radius").Value - (Sqrt(windowset.Dimensions("Overall Frame Radius").Value ^ 2 - (windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
						If windowset.Dimensions("Overall Frame Height").Value > eyebrowheight Then
							windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
						ElseIf windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
							windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + eyebrowheight
						End If
					End If
				End If

			Case "Overall Frame Height"
				If windowset.Dimensions("Overall Frame Width").Value > 0 AndAlso windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
					' The rise implied by the new height must lie in (0, W/2]. Otherwise the short
					' side is recomputed. For example, W=60, H=70 and S=30 give a rise of 40,
					' which is more than 30, so the side is recalculated.
					eyebrowheight = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value
					If eyebrowheight > windowset.Dimensions("Overall Frame Width").Value / 2 Or eyebrowheight <= 0 Then
						If CSCalcSide(windowset) > 0 Then
							windowset.Dimensions("Overall Frame Short Side").Value = CSCalcSide(windowset)
						Else
							windowset.Dimensions("Overall Frame Short Side").Value = CalcSide(windowset, GetWindowsetShape(windowset))
						End If

					End If
				End If
				' A second pass reconciles radius and sides. It branches on whether "Standard
				' Radius" exists and whether it is positive, zero or negative.
				If windowset.Dimensions("Overall Frame Width").Value > 0 Then
					If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
						If windowset.Dimensions("Standard Radius").Value > 0 Then
							eyebrowheight = windowset.Dimensions("Overall Frame Radius").Value - (Sqrt(windowset.Dimensions("Overall Frame Radius").Value ^ 2 - (windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
							If windowset.Dimensions("Overall Frame Height").Value > eyebrowheight Then
								windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
							Else
								' Under a fixed standard radius, a height not above the rise
								' cannot fit the arch, so the edit is undone.
								NewDimension.Value = OldDimension.Value
							End If
						ElseIf windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
							'Calculate radius if width and height are known
							If CSCalcRadius(windowset) > 0 Then
								windowset.Dimensions("Overall Frame Radius").Value = CSCalcRadius(windowset)
							Else
								windowset.Dimensions("Overall Frame Radius").Value = CalcRadius(windowset, GetWindowsetShape(windowset))
							End If
						Else
							' The side can only be solved from the radius when R > W/2. A smaller
							' radius cannot span the width, so nothing changes.
							If windowset.Dimensions("Overall Frame Radius").Value > windowset.Dimensions("Overall Frame Width").Value / 2 Then
								'Calculate side if width and radius are known
								If CSCalcSide(windowset) > 0 Then
									windowset.Dimensions("Overall Frame Short Side").Value = CSCalcSide(windowset)
								Else
									windowset.Dimensions("Overall Frame Short Side").Value = CalcSide(windowset, GetWindowsetShape(windowset))
								End If
							End If
						End If
					ElseIf windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
						If CSCalcRadius(windowset) > 0 Then
							windowset.Dimensions("Overall Frame Radius").Value = CSCalcRadius(windowset)
						ElseIf InStr(windowset.Name, "Casement") < 1 Then
							windowset.Dimensions("Overall Frame Radius").Value = CalcRadius(windowset, GetWindowsetShape(windowset))
						End If
					Else
						If windowset.Dimensions("Overall Frame Radius").Value > windowset.Dimensions("Overall Frame Width").Value / 2 Then
							'Calculate side if width and radius are known
							If CSCalcSide(windowset) > 0 Then
								windowset.Dimensions("Overall Frame Short Side").Value = CSCalcSide(windowset)
							Else
								windowset.Dimensions("Overall Frame Short Side").Value = CalcSide(windowset, GetWindowsetShape(windowset))
							End If
						End If
					End If
				End If

			Case "Overall Frame Short Side"
				' Changing the short side either recomputes the height around a fixed standard
				' radius, or, when no standard radius exists, lets the radius follow.
				If windowset.Dimensions("Overall Frame Width").Value > 0 Then
					If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
						If windowset.Dimensions("Standard Radius").Value > 0 Then
							If CSCalcHeight(windowset) > 0 Then
								windowset.Dimensions("Overall Frame Height").Value = CSCalcHeight(windowset)
							Else
								windowset.Dimensions("Overall Frame Height").Value = CalcHeight(windowset, GetWindowsetShape(windowset))
							End If
						End If
					Else
						' When no standard radius exists, a rise strictly between 0 and W/2 is
						' used to derive the radius. Failing that, an existing radius larger than
						' W/2 sets the height. Otherwise the edit is reverted.
						eyebrowheight = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value
						If eyebrowheight < windowset.Dimensions("Overall Frame Width").Value / 2 And eyebrowheight > 0 Then
							windowset.Dimensions("Overall Frame Radius").Value = CalcRadius(windowset, GetWindowsetShape(windowset))
						Else
							If windowset.Dimensions("Overall Frame Radius").Value > windowset.Dimensions("Overall Frame Width").Value / 2 Then
								windowset.Dimensions("Overall Frame Height").Value = CalcHeight(windowset, GetWindowsetShape(windowset))
							Else
								NewDimension.Value = OldDimension.Value
							End If
						End If
					End If
				End If

			Case "Standard Radius"
				ValidateRadius(NewDimension, windowset)
				' A negative standard radius exposes the free "Overall Frame Radius" for entry.
				' Zero or positive hides it and copies the standard value into it, so zero also
				' overwrites the radius with 0.
				If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
					If windowset.Dimensions("Standard Radius").Value < 0 Then
						windowset.Dimensions("Overall Frame Radius").Visible = True
					Else
						windowset.Dimensions("Overall Frame Radius").Visible = False
						windowset.Dimensions("Overall Frame Radius").Value = windowset.Dimensions("Standard Radius").Value
					End If
					' Only a positive standard radius with a known width refits the sides through
					' the sagitta. The height wins when it exceeds the rise, as in the width case.
					If windowset.Dimensions("Standard Radius").Value > 0 AndAlso windowset.Dimensions("Overall Frame Width").Value > 0 Then
						eyebrowheight = windowset.Dimensions("Overall Frame Radius").Value - (Sqrt(windowset.Dimensions("Overall Frame Radius").Value ^ 2 - (windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
						If windowset.Dimensions("Overall Frame Height").Value > eyebrowheight Then
							windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
						ElseIf windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
							windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + eyebrowheight
						End If
					End If
				End If

			Case "Overall Frame Radius"
				' A radius of half the width or less cannot form the arch, so the edit is reverted
				' before any validation runs.
				If windowset.Dimensions("Overall Frame Width").Value / 2 >= windowset.Dimensions("Overall Frame Radius").Value Then
					NewDimension.Value = OldDimension.Value
				Else
					ValidateRadius(NewDimension, windowset)
					If windowset.Dimensions("Overall Frame Width").Value > 0 Then
						eyebrowheight = windowset.Dimensions("Overall Frame Radius").Value - (Sqrt(windowset.Dimensions("Overall Frame Radius").Value ^ 2 - (windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
						If windowset.Dimensions("Overall Frame Height").Value > eyebrowheight Then
							windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
						ElseIf windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
							windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + eyebrowheight
						End If
					End If
				End If
		End Select

		' Every window takes the windowset height after the recalculation, so the windows match
		' the new overall height.
		If windowset.Height > 0 Then
			For Each win In windowset.Windows
				win.Height = windowset.Height
			Next
		End If
		' This is the final guard. The height must stay above the short side, and a violating
		' height or short-side edit is restored from OldDimension.
		If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
			If NewDimension.BackendName = "Overall Frame Height" AndAlso windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then NewDimension.Value = OldDimension.Value
			If NewDimension.BackendName = "Overall Frame Short Side" AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then NewDimension.Value = OldDimension.Value
		End If

	End Sub
	''' <summary>
	''' Only a positive "Overall Frame Height" edit, matched by display name, is acted on, and only
	''' when GrowSize is off. That value is then pushed into every grid window's "Frame Height", and
	''' all other edits are ignored.
	''' </summary>
	Public Sub DimensionChangeLogicFullOval(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

		If Not windowset.GrowSize Then
			If NewDimension.DisplayName = "Overall Frame Height" Then
				If NewDimension.Value > 0 Then
					Dim win As Window
					For Each win In windowset.WindowsGrid.Windows
						win.Dimensions("Frame Height").Value = NewDimension.Value
					Next
				End If
			End If
		End If

	End Sub
	''' <summary>
	''' Both branches call ValidateRadiusGothicEyebrow, so every edit gets the same radius
	''' validation whatever its name.
	''' </summary>
	Public Sub DimensionChangeLogicGothicEyebrow(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
		Select Case NewDimension.BackendName
			Case "Overall Frame Width", "Frame Height"
				ValidateRadiusGothicEyebrow(NewDimension, windowset)
			Case Else
				ValidateRadiusGothicEyebrow(NewDimension, windowset)
		End Select
	End Sub
	''' <summary>
	''' Handles a pointed (gothic) arch on straight sides. Its rise is Sqrt(R^2 - (R - W/2)^2). For
	''' example, R=60 and W=60 give Sqrt(3600-900) ≈ 51.96. The Select matches on DisplayName, while
	''' the closing guard checks BackendName.
	''' </summary>
	Public Sub DimensionChangeLogicGothicEyebrowAboveSpringline(ByVal dimension As Dimension, ByVal tempdimension As Dimension, ByVal windowset As AWindowset)

		Dim eyebrowheight As Single
		Dim mullwidths As Single
		Dim mull As Mull
		Dim win As Window
		Dim newwidth As Single

		Select Case dimension.DisplayName
			Case "Overall Frame Width"
#Region "DimensionChangeLogicGothicEyebrowAboveSpringline:"
				' When height and short side are both known, the rise is recomputed for the new
				' width. A rise above the current height raises the height to rise + short side;
				' otherwise the short side absorbs the difference.
				If windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
					eyebrowheight = Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - ((windowset.Dimensions("Overall Frame Radius").Value - windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
					If eyebrowheight > windowset.Dimensions("Overall Frame Height").Value Then
						windowset.Dimensions("Overall Frame Height").Value = eyebrowheight + windowset.Dimensions("Overall Frame Short Side").Value
					Else
						windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
					End If
				End If
				' The width is split evenly across the windows after the mull widths are removed.
				' For example, 100 wide with two mulls of 2 and NumberWide 3 gives (100-4)/3 = 32
				' per window. This is skipped when the edited and previous dimension are the same
				' object.
				If InStr(dimension.DisplayName, "Width") > 0 Then
					If dimension IsNot tempdimension Then
						For Each mull In windowset.mulls
							mullwidths += mull.Width
						Next

						newwidth = (dimension.Value - mullwidths) / windowset.NumberWide

						For Each win In windowset.WindowsGrid.Windows
							win.Dimensions("Frame Width").Value = newwidth
						Next
					End If
				End If
#End Region 'DimensionChangeLogicGothicEyebrowAboveSpringline:
			Case "Overall Frame Height"
#Region "DimensionChangeLogicGothicEyebrowAboveSpringline:"
				' A new height must clear the rise so that a positive short side remains. If it
				' does not, the edit is reverted.
				If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
					eyebrowheight = Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - ((windowset.Dimensions("Overall Frame Radius").Value - windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
					If windowset.Dimensions("Overall Frame Height").Value > eyebrowheight Then
						windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
					Else
						dimension.Value = tempdimension.Value
					End If
				End If
#End Region 'DimensionChangeLogicGothicEyebrowAboveSpringline:
			Case "Overall Frame Short Side"
#Region "DimensionChangeLogicGothicEyebrowAboveSpringline:"
				If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
					'Added to keep the shortside from exceeding the total height
					If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
						dimension.Value = tempdimension.Value
						'Added to keep the shortside from exceeding the eyebrow height
					ElseIf windowset.Dimensions("Overall Frame Width").Value / 2 < windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value Then
						'Added Call to to Validate the radius when the shortside value is changed.
						ValidateRadiusGothicEyebrowAboveSpringline(dimension, windowset)
					Else
						'Should not let the shortside go above the height for GothicEyebrowAboveSpringline
						dimension.Value = tempdimension.Value
					End If
				End If
#End Region 'DimensionChangeLogicGothicEyebrowAboveSpringline:
			Case "Overall Frame Radius"
#Region "DimensionChangeLogicGothicEyebrowAboveSpringline:"
				' A radius counts only when twice it exceeds the width. The sides are then refit:
				' the short side shrinks to height - rise when the rise fits, or else the height
				' grows to short side + rise.
				If windowset.Dimensions("Overall Frame Width").Value > 0 Then
					If dimension.Value * 2 > windowset.Dimensions("Overall Frame Width").Value Then
						eyebrowheight = Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - ((windowset.Dimensions("Overall Frame Radius").Value - windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2))
						If eyebrowheight < windowset.Dimensions("Overall Frame Height").Value Then
							windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - eyebrowheight
						Else
							windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + eyebrowheight
						End If
					Else

						'Added to fix case where radius is not validated for the new value
						dimension.Value = tempdimension.Value

					End If
				End If
#End Region 'DimensionChangeLogicGothicEyebrowAboveSpringline:
		End Select

		If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
			If dimension.BackendName = "Overall Frame Height" AndAlso windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then dimension.Value = tempdimension.Value
			If dimension.BackendName = "Overall Frame Short Side" AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then dimension.Value = tempdimension.Value
		End If

	End Sub
	''' <summary>
	''' Handles a half-round top on straight sides, where the rise is half the width. For example,
	''' W=60 and H=50 give a short side of 20. The short side is locked when present.
	''' </summary>
	Public Sub DimensionChangeLogicHalfRoundAboveSpringline(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

		If Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
			windowset.Dimensions("Overall Frame Short Side").Locked = True
		End If

		Select Case NewDimension.BackendName
			Case "Overall Frame Width"
#Region "DimensionChangeLogicHalfRoundAboveSpringline:"
				If windowset.Dimensions("Overall Frame Height").Value > 0 Then
					' The height is kept when it exceeds W/2; otherwise it is raised to short side
					' + W/2.
					If windowset.Dimensions("Overall Frame Width").Value / 2 < windowset.Dimensions("Overall Frame Height").Value Then
						windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - (windowset.Dimensions("Overall Frame Width").Value / 2)
					Else
						windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + (windowset.Dimensions("Overall Frame Width").Value / 2)
					End If
				End If
#End Region 'DimensionChangeLogicHalfRoundAboveSpringline:
			Case "Overall Frame Height"
#Region "DimensionChangeLogicHalfRoundAboveSpringline:"
				' A height at or below half the width leaves no straight side, so the stored
				' height is restored. This writes to the windowset entry rather than to
				' NewDimension.
				If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Width").Value / 2 Then
					' For a HalfRound first window, the rise is the width minus the first mull's
					' width and twice that window's radius point offset, halved. For example,
					' W=100, a mull of 4 and an offset of 3 give (100-4-6)/2 = 45. This indexes
					' mulls(0), so at least one mull is required on this path.
					If windowset.Windows(0).WindowType = WindowTypes.HalfRound Then
						windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - ((windowset.Dimensions("Overall Frame Width").Value - windowset.mulls(0).Width - 2 * windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value) / 2)

					Else
						windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Width").Value / 2
					End If
				Else
					windowset.Dimensions("Overall Frame Height").Value = OldDimension.Value
				End If
#End Region 'DimensionChangeLogicHalfRoundAboveSpringline:
			Case "Overall Frame Short Side"
#Region "DimensionChangeLogicHalfRoundAboveSpringline:"
				If windowset.Dimensions("Overall Frame Width").Value > 0 Then
					' The short side drives the height using the same rise rule as the height
					' case, offsets included for a HalfRound first window.
					If windowset.Windows(0).WindowType = WindowTypes.HalfRound Then
						windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + (windowset.Dimensions("Overall Frame Width").Value - windowset.mulls(0).Width - 2 * windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value) / 2

					Else
						windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + (windowset.Dimensions("Overall Frame Width").Value / 2)
					End If
					' Only the short-side case copies the windowset height into each window here.
					Dim window As Window
					For Each window In windowset.Windows
						window.Height = windowset.Height
					Next
				End If
#End Region 'DimensionChangeLogicHalfRoundAboveSpringline:
		End Select
		If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
			If NewDimension.BackendName = "Overall Frame Height" AndAlso windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then NewDimension.Value = OldDimension.Value
			If NewDimension.BackendName = "Overall Frame Short Side" AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then NewDimension.Value = OldDimension.Value
		End If

	End Sub
	''' <summary>
	''' Handles a regular hexagon whose width and height are tied by fixed 30-degree factors.
	''' Non-positive entries are rejected first, so later formulas see a positive value.
	''' </summary>
	Public Sub DimensionChangeLogicHexagon(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

		'Make sure new dimension value is not less than or equal to 0
		If NewDimension.Value <= 0 Then
			NewDimension.Value = OldDimension.Value
		End If

		'Hexagon Height and Width Relationships
		'Hexagon Angle = 30 Degrees
		'Hexagon Angle in Radians = Math.PI/6
		'Use the Following Equations to Determine the Remaining Sides 
		'W = (b/(2Cos(a))) + (b*Tan(a))
		If windowset.Dimensions("Overall Frame Width").Value = 0 _
			Or (InStr(NewDimension.DisplayName, "Height") > 0 And NewDimension.Value <> OldDimension.Value) Then
			' The new value is used as b, whichever dimension was edited: W = b/(2Cos30) + b*Tan30
			' ≈ 0.5774b + 0.5774b ≈ 1.1547b. For example, b=100 gives W ≈ 115.47. This runs only
			' when the width is still 0 or a height-named dimension actually changed.
			windowset.Dimensions("Overall Frame Width").Value = (NewDimension.Value / (2 * Cos(Math.PI / 6))) + (NewDimension.Value * Tan(Math.PI / 6))
		End If
		' The first window's frame width mirrors the overall width.
		windowset.Windows(0).Dimensions("Frame Width").Value = windowset.Dimensions("Overall Frame Width").Value

		'Solve for the Height.  Transform the equation below to set frame height from width
		'H = b/((1/(2Cos(a))) + Tan(a))

		windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Width").Value / ((1 / (2 * Cos(Math.PI / 6))) + Tan(Math.PI / 6))
		' The height has just been recomputed from the width by the inverse factor. An edited
		' height therefore comes back unchanged apart from rounding, while a width edit sets the
		' height to W/1.1547, for example 115.47 to 100. The first window's frame height then
		' follows.
		windowset.Windows(0).Dimensions("Frame Height").Value = windowset.Dimensions("Overall Frame Height").Value

	End Sub
	''' <summary>
	''' Handles an isosceles triangle whose apex height can be driven by a roof pitch, the ratio of
	''' rise to run over half the width. For example, rise 6 and run 12 give a pitch of 0.5, and a
	''' width of 100 then gives a height of 25.
	''' </summary>
	Public Sub DimensionChangeLogicIsoscelesTriangle(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)


		Dim ht As Dimension = windowset.Dimensions("Overall Frame Height")
		Dim ws As Dimension = windowset.Dimensions("Overall Frame Width")
		Dim dim1 As Dimension
		Dim ui As Boolean
		Dim pitch As Single
		' When the pitch-entry answer itself is being edited, the edited dimension is used, so a
		' newly chosen answer is seen at once.
		If NewDimension.DisplayName = "Roof Pitch Entry" Then
			dim1 = NewDimension
		Else
			dim1 = windowset.Dimensions("Roof Pitch Entry")
		End If
		ui = False
		If Not IsNothing(dim1) Then
			' The pitch is applied only when the answer is "Yes" and the rise is positive;
			' otherwise ui stays False and widths leave the height alone.
			If dim1.CurrentAnswer Is dim1.Answers("Yes") Then
				If windowset.Dimensions("Roof Pitch Rise").Value > 0 Then
					ui = True
					pitch = windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
				End If
			End If
		End If

		Select Case NewDimension.BackendName
			Case "Overall Frame Width"
#Region "DimensionChangeLogicIsoscelesTriangle:"
				' Reassigning ws only changes the local reference. The new width reaches the
				' height through pitch * W/2.
				ws = NewDimension
				If ui Then ht.Value = pitch * (ws.Value / 2)
#End Region 'DimensionChangeLogicIsoscelesTriangle:
			Case "Overall Frame Height"
#Region "DimensionChangeLogicIsoscelesTriangle:"
				' A height edit changes no other dimension; the pitch is left as stored.
				ht = NewDimension
#End Region 'DimensionChangeLogicIsoscelesTriangle:
			Case "Roof Pitch Entry"
#Region "DimensionChangeLogicIsoscelesTriangle:"
				' Turning pitch entry on shows rise and run and derives the rise from the current
				' shape: rise = run * H/(W/2). For example, run 12, H 25 and W 100 give 6. The
				' height is locked because the pitch now drives it.
				If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
					windowset.Dimensions("Roof Pitch Rise").Visible = True
					windowset.Dimensions("Roof Pitch Run").Visible = True
					If ht.Value > 0 And ws.Value > 0 Then
						windowset.Dimensions("Roof Pitch Rise").Value = windowset.Dimensions("Roof Pitch Run").Value * ht.Value / (ws.Value / 2)
					End If
					windowset.Dimensions("Overall Frame Height").Locked = True
				Else
					windowset.Dimensions("Roof Pitch Rise").Visible = False
					windowset.Dimensions("Roof Pitch Run").Visible = False
					windowset.Dimensions("Overall Frame Height").Locked = False
				End If
#End Region 'DimensionChangeLogicIsoscelesTriangle:
			Case "Roof Pitch Rise"
#Region "DimensionChangeLogicIsoscelesTriangle:"
				' A positive rise resets the height to W/2 * rise/run when the shape already has a
				' width and height. For example, rise 9, run 12 and W 100 give 37.5.
				If NewDimension.Value <= 0 Then
					NewDimension.Value = OldDimension.Value
				Else
					pitch = NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
					If ws.Value > 0 And ht.Value > 0 Then
						ht.Value = ws.Value / 2 * pitch
					End If
				End If
#End Region 'DimensionChangeLogicIsoscelesTriangle:
			Case "Roof Pitch Run"
#Region "DimensionChangeLogicIsoscelesTriangle:"
				' Changing the run keeps the current slope and rescales the rise. For example, H
				' 25 and W 100 give a pitch of 0.5, so a run of 24 sets the rise to 12.
				If NewDimension.Value <= 0 Then
					NewDimension.Value = OldDimension.Value
				ElseIf ws.Value > 0 And ht.Value > 0 Then
					pitch = ht.Value / (ws.Value / 2)
					windowset.Dimensions("Roof Pitch Rise").Value = pitch * NewDimension.Value

				End If
#End Region 'DimensionChangeLogicIsoscelesTriangle:
		End Select

	End Sub
#End Region

#End Region

End Class
