''' <summary>
''' Reads a multi-panel unit's settings from a ParametricParameterList and turns them into per-panel
''' widths and an operation string. PanelInfoList builds one PanelInfo per counted panel. Each
''' PanelInfo reads its own glass, daylight-opening, position and width values by panel-numbered
''' keys, and marks itself a meeting panel from the operation string. The list's even-panel and
''' even-glass methods spread an overall width across the panels after removing position
''' adjustments, and CalculateOverallPanelWidth sums the widths back. ParseOperation rewrites a unit
''' code's X characters by pocket location and split, and the shared getters read enums and frame
''' offsets, using NotSetSingle to detect missing values.
''' </summary>
Public Class MultiPanelHelpers
	''' <summary>
	''' Sentinel default handed to GetFloatValue; a result equal to it is treated as missing, which
	''' leaves zero free to be stored as a real offset.
	''' </summary>
	Public Const NotSetSingle As Single = Single.Epsilon

	''' <summary>
	''' Characters used in operation strings: ParseOperation maps each 'X' to R, L or B and copies
	''' the others, and '|' marks the split between meeting panels.
	''' </summary>
	Private Class OperationConst
		Public Const Right As Char = "R"c
		Public Const Left As Char = "L"c
		Public Const Fixed As Char = "O"c
		Public Const Both As Char = "B"c
		Public Const Split As Char = "|"c
		Public Const Operating As Char = "X"c
	End Class

	Public Class PanelInfo
		Private m_bMeetingPanel As Boolean = False

		Public ReadOnly Property GlassOffsets() As New OffsetSettings

		Public ReadOnly Property DloOffsets() As New OffsetSettings

		Public Property PanelToPanelOffset() As Single = 0

		Public Property Width() As Single = 0

		Public ReadOnly Property MeetingPanel() As Boolean
			Get
				Return Me.m_bMeetingPanel
			End Get
		End Property

		''' <summary>
		''' Each value is read by a key built from the 1-based panel number, so panel 2's sill glass
		''' offset comes from "Panel 2 Glass Sill Offset"; any missing key falls back to 0.
		''' </summary>
		Public Sub New(ByVal params As ParametricParameterList, ByVal panelNumber As Integer, ByVal operation As String)
			Me.GlassOffsets.RightSideOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Glass {0} Offset", "Right Side")), 0)
			Me.GlassOffsets.LeftSideOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Glass {0} Offset", "Left Side")), 0)
			Me.GlassOffsets.TopOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Glass {0} Offset", "Head")), 0)
			Me.GlassOffsets.BottomOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Glass {0} Offset", "Sill")), 0)

			Me.DloOffsets.RightSideOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Daylight Opening {0} Offset", "Right Side")), 0)
			Me.DloOffsets.LeftSideOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Daylight Opening {0} Offset", "Left Side")), 0)
			Me.DloOffsets.TopOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Daylight Opening {0} Offset", "Head")), 0)
			Me.DloOffsets.BottomOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, String.Format("Daylight Opening {0} Offset", "Sill")), 0)

			Me.PanelToPanelOffset = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, "Panel Position Offset"), 0)
			Me.Width = params.GetFloatValue(String.Format("Panel {0} {1}", panelNumber, "Panel Width"), 0)

			' Set the meeting rail flag.
			If operation.Length >= panelNumber Then
				' The operation string is indexed by panel number minus one, so with "O|O" panel 2
				' is the meeting panel; a string shorter than the panel number leaves the flag
				' False.
				Me.m_bMeetingPanel = operation(panelNumber - 1) = OperationConst.Split
			End If

		End Sub

	End Class

	Public Class PanelInfoList
		Inherits List(Of PanelInfo)

		''' <summary>
		''' Starts as NotSetSingle so TotalPanelPositionAdjustments can tell whether a meeting
		''' offset was ever supplied.
		''' </summary>
		Private m_fMeetingPanelOffset As Single = NotSetSingle

		' Keep track of the meeting offset.
		Public ReadOnly Property MeetingPanelOffset() As Single
			Get
				Return Me.m_fMeetingPanelOffset
			End Get
		End Property

		''' <summary>
		''' True when at least one panel was flagged as meeting; this gates whether the meeting
		''' offset is counted.
		''' </summary>
		Public ReadOnly Property HasSplit() As Boolean
			Get
				Return Me.Where(Function(p) p.MeetingPanel).Count > 0
			End Get
		End Property

		''' <summary>
		''' Convert.ToInt32 rounds the float count, and zero or a negative count leaves the list
		''' empty; every panel receives the whole "Panel Operation" string and picks out its own
		''' character.
		''' </summary>
		Public Sub New(ByVal params As ParametricParameterList)
			Dim panelCount As Integer
			Dim i As Integer

			' Collect the meeting rail offset.
			Me.m_fMeetingPanelOffset = params.GetFloatValue("Meeting Panel Offset", NotSetSingle)

			' Get the number of panels.
			panelCount = Convert.ToInt32(params.GetFloatValue("Number of Panels", 0))

			' Loop for each panel.
			For i = 1 To panelCount
				' Build the panel info items.
				Me.Add(New PanelInfo(params, i, params.GetStringValue("Panel Operation", String.Empty)))
			Next i

		End Sub

		''' <summary>
		''' A width sum of zero, including an empty list, returns False.
		''' </summary>
		Public Function PanelWidthsSet() As Boolean
			Return Me.Select(Function(pp) pp.Width).Sum > 0
		End Function

		''' <summary>
		''' The width left after position adjustments is split equally. Example: width 100,
		''' adjustments 4, three panels gives 32 each. An empty list skips the loop, so no division
		''' by zero occurs.
		''' </summary>
		Public Sub CalculateEvenPanel(ByVal width As Single)

			' Get the avaiable width.
			width -= TotalPanelPositionAdjustments()

			' Even out the panel.
			For Each panel As PanelInfo In Me
				' Set the panel width.
				panel.Width = width / Count
			Next

		End Sub

		''' <summary>
		''' Splits what remains after adjustments and all glass offsets, then adds each panel's own
		''' glass width offset back. Example: width 100, adjustments 4, two panels with glass width
		''' offsets 2 and 4 gives (100-4-6)/2 = 45, so widths 47 and 49, totalling 96 = 100 - 4.
		''' </summary>
		Public Sub CalculateEvenGlass(ByVal width As Single)

			' Remove offsets other panels.
			width -= TotalPanelPositionAdjustments()

			' Remove glass offsets.
			width -= TotalGlassOffsets()

			' Even out the panel.
			For Each panel As PanelInfo In Me
				' Add the glass offset back.
				panel.Width = Convert.ToSingle((width / Count) + panel.GlassOffsets.WidthOffset)
			Next

		End Sub

		''' <summary>
		''' Reverses the even-width methods: widths 47 and 49 plus adjustments 4 give 100 again.
		''' Adjustments are added only when the widths sum above zero, so an unset list reports 0,
		''' and a negative total is clamped to 0.
		''' </summary>
		Public Function CalculateOverallPanelWidth() As Single

			' Get the width.
			Dim width = Me.Select(Function(pp) pp.Width).Sum

			' Add adjustments.
			If width > 0 Then width += TotalPanelPositionAdjustments()

			' Make sure the result doesn't go below zero.
			If width < 0 Then width = 0

			' Return the overall width.
			Return width

		End Function

		''' <summary>
		''' Only non-meeting panels contribute their position offset; the single meeting offset is
		''' added once, and only when a split exists and the parameter was supplied. Example:
		''' non-meeting offsets 1 and 2 plus a meeting offset of 0.5 give 3.5.
		''' </summary>
		Public Function TotalPanelPositionAdjustments() As Single

			' Total the adjustments.
			Dim total = Me.Where(Function(pp) Not pp.MeetingPanel).Select(Function(pp) pp.PanelToPanelOffset).Sum

			' Add the meeting rail adjustment.
			total = Me.Where(Function(pp) Not pp.MeetingPanel).Select(Function(pp) pp.PanelToPanelOffset).Sum
			If Me.HasSplit AndAlso Me.MeetingPanelOffset <> NotSetSingle Then total += Me.MeetingPanelOffset

			Return total

		End Function

		''' <summary>
		''' Sum of every panel's glass width offset, which CalculateEvenGlass removes before
		''' dividing and then adds back per panel.
		''' </summary>
		Public Function TotalGlassOffsets() As Single

			' Total the glass offsets.
			Dim total = CSng(Me.Select(Function(pp) pp.GlassOffsets.WidthOffset).Sum)
			total = CSng(Me.Select(Function(pp) pp.GlassOffsets.WidthOffset).Sum)

			Return total

		End Function

	End Class

	''' <summary>
	''' Read by name in GetCalculationType; PanelWidth shares EqualPanel's value 2, so either name
	''' yields the same member, while GlassWidth is a separate value 5.
	''' </summary>
	Public Enum WidthCalculationTypes
		None
		EqualGlass
		EqualPanel
	    ' Members the PK libraries name (appended).
	    GlassWidth = 5
	    PanelWidth = EqualPanel
	End Enum

	Public Enum PocketLocations
		None
		Right
		Left
		Both
	End Enum

	''' <summary>
	''' Cleans the code and rewrites each 'X' by pocket location while copying every other
	''' character; some X's append nothing, so the result can be shorter than the cleaned source.
	''' </summary>
	Public Shared Function ParseOperation(ByVal source As String, ByVal pocketLocation As PocketLocations) As String
		Dim bMeetingPanel As Boolean
		Dim splitIndex As Integer
		Dim cConst As Char

		' Remove anything that isn't 'X', 'O', 'B', 'L', 'R', '-', or '|'
		Dim regex As New System.Text.RegularExpressions.Regex("[^XORLB|-]")
		source = regex.Replace(source, String.Empty)

		' Every '-' becomes a '|'
		regex = New System.Text.RegularExpressions.Regex("-")
		source = regex.Replace(source, "|")

		Dim window As New System.Text.StringBuilder(source.Length)

		' Get the pipe location.
		splitIndex = source.IndexOf(OperationConst.Split)

		bMeetingPanel = splitIndex >= 0
		cConst = ControlChars.NullChar

		For i As Integer = 0 To source.Length - 1
			cConst = source(i)

			Select Case cConst
				Case OperationConst.Operating
					Select Case pocketLocation
						' With a split, X's before it become L and after it R; without one every X
						' becomes B.
						Case PocketLocations.Both
							If bMeetingPanel Then
								window.Append(IIf(i > splitIndex, OperationConst.Right, OperationConst.Left))
							Else
								window.Append(OperationConst.Both)
							End If
						' With a split, X's before it are L; the X just after the split is R
						' unless it is last, where nothing is appended; a last X is L and other
						' X's after the split are B.
						Case PocketLocations.Left
							If bMeetingPanel Then
								If i < splitIndex Then
									window.Append(OperationConst.Left)
								ElseIf i = splitIndex + 1 Then
									If i <> source.Length - 1 Then
										window.Append(OperationConst.Right)
									End If
								ElseIf i = source.Length - 1 Then
									window.Append(OperationConst.Left)
								Else
									window.Append(OperationConst.Both)
								End If
							Else
								window.Append(OperationConst.Left)
							End If
						' Mirror of the Left case: X's after the split are R; the X just before it
						' is L unless it is first, where nothing is appended; a first X is R and
						' other X's before the split are B.
						Case PocketLocations.Right
							If bMeetingPanel Then
								If i > splitIndex Then
									window.Append(OperationConst.Right)
								ElseIf i = splitIndex - 1 Then
									If i <> 0 Then
										window.Append(OperationConst.Left)
									End If
								ElseIf i = 0 Then
									window.Append(OperationConst.Right)
								Else
									window.Append(OperationConst.Both)
								End If
							Else
								window.Append(OperationConst.Right)
							End If
						Case Else
							' With a split, an end X opens outward (R at the start, L at the end)
							' unless it sits beside the split, where it is dropped; a middle X is
							' B when its side's end is also X, otherwise L before the split and R
							' after. Example: "XO|OX" becomes "RO|OL", while "X|X" becomes just
							' "|".
							If bMeetingPanel Then
								' Check the win is at the start of the unit code.
								If i = 0 Then
									If i + 1 <> splitIndex Then
										window.Append(OperationConst.Right)
									End If
									' Check if the win is at the end of the unit code.
								ElseIf i = source.Length - 1 Then
									If i - 1 <> splitIndex Then
										window.Append(OperationConst.Left)
									End If
								Else
									If i < splitIndex AndAlso source(0) = OperationConst.Operating Then
										window.Append(OperationConst.Both)
									ElseIf i > splitIndex AndAlso source(source.Length - 1) = OperationConst.Operating Then
										window.Append(OperationConst.Both)
									Else
										window.Append(IIf(i < splitIndex, OperationConst.Left, OperationConst.Right))
									End If
								End If
							Else
								' Without a split the first X is R, the last L and the rest B, so
								' "XXX" becomes "RBL"; a lone "X" takes the i = 0 branch and
								' becomes R.
								If i = 0 Then
									window.Append(OperationConst.Right)
								ElseIf i = source.Length - 1 Then
									window.Append(OperationConst.Left)
								Else
									window.Append(OperationConst.Both)
								End If
							End If

					End Select

				Case Else
					' Pipes keep their value.
					window.Append(cConst)

			End Select
		Next

		Return (window.ToString)

	End Function

	Public Shared Function GetCalculationType(ByVal params As PKLibrary.ParametricParameterList) As WidthCalculationTypes

		' Get the calculation type.
		Dim calcType As WidthCalculationTypes
		' A missing or unrecognised name falls back to None; this overload matches names
		' case-sensitively.
		If Not [Enum].TryParse(Of WidthCalculationTypes)(params.GetStringValue("Panel Calculation Type", String.Empty), calcType) Then calcType = WidthCalculationTypes.None

		Return calcType

	End Function

	Public Shared Function GetPocketLocation(ByVal params As ParametricParameterList) As PocketLocations

		' Get the pocket location.
		Dim location As PocketLocations
		' Falls back to None on a missing or unrecognised name, so ParseOperation then takes its
		' Case Else branch.
		If Not [Enum].TryParse(Of PocketLocations)(params.GetStringValue("Pocket Location", String.Empty), location) Then location = PocketLocations.None

		Return location

	End Function

	''' <summary>
	''' Each offset is assigned only when its parameter came back as something other than
	''' NotSetSingle, so absent parameters leave the new OffsetSettings at its own defaults.
	''' </summary>
	Public Shared Function GetFrameToPanelOffsets(ByVal params As ParametricParameterList) As OffsetSettings
		Dim offset As Single

		' Get the offsets.
		Dim offsets As New OffsetSettings

		' Get the offsets.
		offset = params.GetFloatValue("Frame To Panel Right Side Offset", NotSetSingle)
		If offset <> NotSetSingle Then offsets.RightSideOffset = offset
		offset = params.GetFloatValue("Frame To Panel Left Side Offset", NotSetSingle)
		If offset <> NotSetSingle Then offsets.LeftSideOffset = offset
		offset = params.GetFloatValue("Frame To Panel Head Offset", NotSetSingle)
		If offset <> NotSetSingle Then offsets.TopOffset = offset
		offset = params.GetFloatValue("Frame To Panel Sill Offset", NotSetSingle)
		If offset <> NotSetSingle Then offsets.BottomOffset = offset

		Return offsets

	End Function

End Class
