Imports System.Text.RegularExpressions

Public Class EdsTransomCalculationSpecifications
	Inherits ACalculationSpecification

	#Region "Constants"

	' PK.591 Nov 18 2014
	Private Const BaseOffsetPattern As String = "(Sill|(?:Left |Right )?Side|Head)"
	''' <summary>
	''' {0} becomes the side alternation, so group 1 holds the side name. For example, "Glass
	''' Left Side Offset" gives "Left Side" and "Glass Side Offset" gives "Side". Matching is
	''' case-sensitive and must cover the whole name.
	''' </summary>
	Private Const GlassOffsetFormat As String = "^Glass {0} Offset$"
	Private Const DloOffsetFormat As String = "^Daylight Opening {0} Offset from Glass$"
	Public Shared ReadOnly GlassOffsetPattern As String = String.Format( GlassOffsetFormat, BaseOffsetPattern )
	Public Shared ReadOnly DloOffsetPattern As String = String.Format( DloOffsetFormat, BaseOffsetPattern )

	' PK.591 Nov 14 2014
	Public Shared ReadOnly AllOffsetPattern As String = String.Format( "(?:{0})|(?:{1})", GlassOffsetPattern, DloOffsetPattern )

	#End Region

	#Region "Constructors"

	''' <summary>
	''' Creates a new instance of the EDS Transom calculation specifications class.
	''' </summary>
	''' <param name="assignedADP">The ADP to which these calculation specifications are associated.</param>
	Public Sub New( ByVal assignedADP As AAdvacnedDrawingParametric )
		MyBase.New( assignedADP )

		' Initialize references.
		Me.FrameToGlassOffsets = New OffsetSettings
		Me.GlassToDaylightOpeningOffsets = New OffsetSettings
		' All three sets exist once construction ends. Only the first two are filled from
		' parameters, and EqualWithinTolerance does not compare NominalOffsets.
		Me.NominalOffsets = New OffsetSettings
	End Sub

	#End Region

	#Region "Properties"

	' 0.0.5481
	Public Property FrameToGlassOffsets As OffsetSettings

	' 0.0.5481
	Public Property GlassToDaylightOpeningOffsets As OffsetSettings

	' 0.0.5530
	Public Property NominalOffsets As OffsetSettings

	#End Region

	#Region "Inheritance overrides"

	#End Region

	#Region "Additional illumination points"

	#End Region

	#Region "Other Public properties and methods"	'********************************************************************************

	''' <summary>
	''' Creates a new instance of the EDS Transom calculation specifications class for the given ADP.
	''' </summary>
	''' <param name="assignedAdp">The ADP to which these calculation specifications will be associated.</param>
	''' <param name="params">The parameters by which the settings will fill themselves.</param>
	Public Sub New( ByVal assignedAdp As AAdvacnedDrawingParametric, ByVal params As ParametricParameterList )
		' This must run first, because the fill calls below write into the offset objects it
		' creates.
		Me.New( assignedAdp )

		Me.FillOffsetsFromParameters( Me.FrameToGlassOffsets, params, GlassOffsetPattern )
		Me.FillOffsetsFromParameters( Me.GlassToDaylightOpeningOffsets, params, DloOffsetPattern )
	End Sub

	''' <summary>
	''' Creates offset settings from the given parameters.
	''' </summary>
	''' <param name="offsets">The offset settings to fill.</param>
	''' <param name="params">The parameters to fill the settings with.</param>
	''' <param name="matchPattern">The pattern to use to match the parameter names.</param>
	Private Sub FillOffsetsFromParameters( ByVal offsets As OffsetSettings, ByVal params As ParametricParameterList, ByVal matchPattern As String )
		Dim sideOffset As Single

		Dim regexMatch As Match = Nothing
		Dim findOffsetParams As New List( Of Tuple( Of String, ParametricParameter ) )( 5 )
		For Each currentParam As ParametricParameter In params
			' Regex.Match throws if a parameter name is Nothing. Parameters whose names do not
			' match are skipped.
			regexMatch = Regex.Match( currentParam.Name, matchPattern )
			If regexMatch.Success Then
				findOffsetParams.Add( New Tuple( Of String, ParametricParameter )( regexMatch.Groups( 1 ).Value, currentParam ) )
			End If
		Next

		' SingleOrDefault yields 0 when no parameter matches and throws when two parameters
		' carry the same side name. A combined Side above 0 sets both sides and ignores Left
		' Side and Right Side, so Side 0.5 gives 0.5 on each side. At 0 or below, each side is
		' read on its own.
		sideOffset = findOffsetParams.Where( Function( ofp ) ofp.Item1 = "Side" ).Select( Function( ofp ) ofp.Item2.FloatValue ).SingleOrDefault
		If sideOffset > 0.0F Then
			offsets.RightSideOffset = sideOffset
			offsets.LeftSideOffset = offsets.RightSideOffset
		Else
			offsets.LeftSideOffset = findOffsetParams.Where( Function( ofp ) ofp.Item1 = "Left Side" ).Select( Function( ofp ) ofp.Item2.FloatValue ).SingleOrDefault
			offsets.RightSideOffset = findOffsetParams.Where( Function( ofp ) ofp.Item1 = "Right Side" ).Select( Function( ofp ) ofp.Item2.FloatValue ).SingleOrDefault
		End If

		' Head maps to top and Sill to bottom, and a missing one becomes 0.
		offsets.TopOffset = findOffsetParams.Where( Function( ofp ) ofp.Item1 = "Head" ).Select( Function( ofp ) ofp.Item2.FloatValue ).SingleOrDefault
		offsets.BottomOffset = findOffsetParams.Where( Function( ofp ) ofp.Item1 = "Sill" ).Select( Function( ofp ) ofp.Item2.FloatValue ).SingleOrDefault
	End Sub

	''' <summary>
	''' Tests the given transom calculation settings for equality within the given tolerance.
	''' </summary>
	''' <param name="settings">The calculation settings to test.</param>
	''' <param name="tolerance">The maximum difference by which two properties can vary and
	''' still be considered equal.</param>
	''' <returns>True if equal within the given tolerance, false otherwise.</returns>
	Public Overloads Function EqualWithinTolerance( ByVal settings As EdsTransomCalculationSpecifications, ByVal tolerance As Double ) As Boolean
		If Not Me.FrameToGlassOffsets.EqualWithinTolerance( settings.FrameToGlassOffsets, tolerance ) OrElse
		   Not Me.GlassToDaylightOpeningOffsets.EqualWithinTolerance( settings.GlassToDaylightOpeningOffsets, tolerance ) Then
			Return False
		End If
		Return True
	End Function

	#End Region

	#Region "Alternate Save methods"

	#End Region

End Class
