Imports System.Drawing
Public Class EdsTransomDaylightOpeningAdp
	Inherits AEdsAdp

	#Region "Constructors"

	''' <summary>
	''' Creates a new instance of the daylight opening of a glass in an EDS transom.
	''' </summary>
	Public Sub New()
		MyBase.New()

		With Me.DrawingSettings
			.LayerName = "Transom DLO"
		End With

		' The shape rests entirely on the specifications.
		Me.AutoCalculateShape = False
	End Sub

	#End Region

	#Region "Properties"

	' PK.591 Nov 14 2014
	Public Overrides Property Shape() As ExtendedShapes
		Get
			Return MyBase.Shape
		End Get
		Set( ByVal value As ExtendedShapes )
			' An unsupported shape throws rather than being ignored, so check IsShapeSupported
			' before assigning.
			If EdsTransomDaylightOpeningAdp.IsShapeSupported( value ) = True Then
				MyBase.Shape = value
			Else
				Throw New System.NotImplementedException( String.Format( "Entry Door System Transom daylight opening does not support the {0} shape", value.ToString ) )
			End If
		End Set
	End Property

	''' <summary>
	''' Gets an array of supported shapes for daylight opening Transom.
	''' </summary>
	''' <value>An array of supported shapes.</value>
	Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
		Get
			' A new array is built on every call, so changing a returned array does not affect
			' IsShapeSupported.
			Return { _
				  ExtendedShapes.Rectangle _
				, ExtendedShapes.ExtendedHalfRound _
				, ExtendedShapes.ExtendedEyebrow _
				, ExtendedShapes.Eyebrow _
				, ExtendedShapes.HalfRound _
				, ExtendedShapes.ExtendedEllipse _
				, ExtendedShapes.Ellipse _
				, ExtendedShapes.NotSpecified _
			}
		End Get
	End Property

	''' <summary>
	''' Checks whether the given shape is supported by this component.
	''' </summary>
	''' <param name="sourceShape">The shape to check.</param>
	''' <returns>True if supported, false otherwise.</returns>
	Public Shared Function IsShapeSupported( ByVal sourceShape As ExtendedShapes ) As Boolean
		Return EdsTransomDaylightOpeningAdp.SupportedShapes.Contains( sourceShape )
	End Function

	#End Region

	#Region "Inheritance overrides"

	' PK.359 May 27 2014
	' PK.591 Nov 14 2014
	Public Overrides Function DrawMeLayers( ByRef oALLayers As ArrayList ) As ArrayList
		' This component does not receive its fill color from the DLO.  It uses its own parent's fill color.
		Me.DrawingSettings.OverrideRegionFillColor = True
		' The flag defaults to True. Only when the parent's own parent is an AEdsAdp does that
		' slab's ShouldSlabFill decide it. Both values are set before the base draw so it sees
		' them.
		If Me.ParentADP IsNot Nothing Then
			Dim edsSlabParent As AEdsAdp = TryCast( Me.ParentADP.ParentADP, AEdsAdp )
			If edsSlabParent IsNot Nothing Then
				Me.DrawingSettings.OverrideRegionFillColor = edsSlabParent.ShouldSlabFill
			End If
		End If

		' This is set on every draw, so any fill color assigned elsewhere is replaced.
		Me.DrawingSettings.RegionFillColor = Color.White

		Return MyBase.DrawMeLayers( oALLayers )
	End Function

	''' <summary>
	''' Recalculates me.
	''' </summary>
	''' <param name="RecalculationSource">The ADP that originated the recalculation
	''' process.  If Nothing, then unclear.</param>
	''' <param name="LastRecalculationSource">The source of the last recalculation
	''' event.  If Nothing, then unclear.</param>
	''' <param name="RecalculationDirection">The direction of the recalculatio from
	''' the ADP that initiated the recalculation.</param>
	Public Overrides Sub Recalculate( ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections )
		FenmeroTrace.WriteLineIf( FenmeroTrace.EdsSystemAdp.TraceVerbose, "EdsTransomDaylightOpeningAdp", "Recalculate" )

		' Add a log entry to the history log.
		If Me.HistoryEnabled = True Then
			Me.AddPkLogEntry( Me.CreatePkLogEntry( Me.GetType.Name.ToString, RecalculationDirection.ToString, "Recalculate" ) )
		End If

		'' Perform the base class functionality.
		MyBase.Recalculate( RecalculationSource, LastRecalculationSource, RecalculationDirection )

		'' Calculate recalculate the parent
		'' PK.591  5491
		If RecalculationDirection = RecalculationDirections.FromChild Then
			' Only FromChild calls move upward. The glass recalculates this opening with
			' FromParent, so that call never reaches the parent from here.
			If RecalculationSource IsNot Me.ParentADP Then
				'' If the parent is present, then ask it to recalculate.
				If Me.ParentADP IsNot Nothing Then
					Me.ParentADP.Recalculate()
				End If
			End If
			' else don't recalculate parent to prevent an infinite loop
		End If

		'' Sync to parent window (the CEDSTransomBoundary) .
		'' PK.591  5519
		If Me.SyncingEnabled = True Then
			' Syncing runs after the base and any parent recalculation, so it works from the
			' updated values.
			Me.OnSyncToWindowRequestedFromRecalculation( RecalculationSource, LastRecalculationSource, RecalculationDirection )
		End If
	End Sub

	#End Region

End Class
