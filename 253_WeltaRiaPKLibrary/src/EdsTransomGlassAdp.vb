Public Class EdsTransomGlassAdp
	Inherits AEdsAdp

	#Region "Constructors"

	''' <summary>
	''' Creates a new instance of an EDS Transom glass.
	''' </summary>
	Public Sub New()
		MyBase.New()

		With Me.DrawingSettings
			.LayerName = "Transom Glass"
		End With

		' Create sub components.
		Me.DaylightOpeningADP = New EdsTransomDaylightOpeningAdp
		With Me.DaylightOpeningADP
			.ParentADP = Me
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
			If EdsTransomGlassAdp.IsShapeSupported( value ) = True Then
				MyBase.Shape = value
			Else
				Throw New System.NotImplementedException( String.Format( "Entry Door System Transom Glass does not support the {0} shape", value.ToString ) )
			End If
		End Set
	End Property

	''' <summary>
	''' Gets an array of supported shapes for TransomGlass.
	''' </summary>
	''' <value>An array of supported shapes.</value>
	Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
		Get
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
		Return EdsTransomGlassAdp.SupportedShapes.Contains( sourceShape )
	End Function

	''' <summary>
	''' Gets or sets the ADP representing a daylight opening of the glass.
	''' </summary>
	Public Property DaylightOpeningADP() As EdsTransomDaylightOpeningAdp

	#End Region

	#Region "Inheritance overrides"

	' PK.591 Nov 14 2014
	Public Overrides Function GetChildADPs( ByVal SearchRecursively As Boolean ) As WeltaRia.PKLibrary.AAdvacnedDrawingParametric()
		' Base children come first, then the opening, then its own children when the search is
		' recursive.
		Dim childADPs As New List( Of AAdvacnedDrawingParametric )( MyBase.GetChildADPs( SearchRecursively ) )

		If Me.DaylightOpeningADP IsNot Nothing Then
			' Add the ADP at a high level.
			childADPs.Add( DirectCast( Me.DaylightOpeningADP, AAdvacnedDrawingParametric ) )

			' Add the ADP's subcomponents, if requested.
			If SearchRecursively = True Then
				childADPs.AddRange( Me.DaylightOpeningADP.GetChildADPs( SearchRecursively ) )
			End If
		End If

		Return childADPs.ToArray
	End Function

	' PK.591 Nov 18 2014
	Public Overrides Function DrawMeLayers( ByRef oALLayers As ArrayList ) As ArrayList
		' DaylightOpeningADP is used here without a check, so it must not be Nothing when
		' drawing. The opening's layers follow the glass's layers in the returned list.
		Dim myLayers As ArrayList = MyBase.DrawMeLayers( oALLayers )

		' Draw the children every time.
		myLayers.AddRange( Me.DaylightOpeningADP.DrawMeLayers( oALLayers ) )

		Return myLayers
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
	Public Overloads Overrides Sub Recalculate( ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections )
		' The order is base recalculation, then the opening, then the parent, then the sync.
		' The opening gets this glass as its source and FromParent as its direction, so it
		' does not call back up into this glass.
		FenmeroTrace.WriteLineIf( FenmeroTrace.EdsSystemAdp.TraceVerbose, "EdsTransomGlassAdp", "Recalculate" )

		' Add a log entry to the history log.
		If Me.HistoryEnabled = True Then
			Me.AddPkLogEntry( Me.CreatePkLogEntry( Me.GetType.Name.ToString, RecalculationDirection.ToString, "Recalculate" ) )
		End If

		'' Perform recalculation functionality.
		MyBase.Recalculate( RecalculationSource, LastRecalculationSource, RecalculationDirection )

		'' Recalculate the daylight opening.
		Me.DaylightOpeningADP.Recalculate( Me, RecalculationSource, RecalculationDirections.FromParent )

		'' Calculate recalculate the parent
		'' PK.591  5491
		If RecalculationDirection = RecalculationDirections.FromChild Then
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
			' Syncing runs last, after the opening and the parent have been recalculated.
			Me.OnSyncToWindowRequestedFromRecalculation( RecalculationSource, LastRecalculationSource, RecalculationDirection )
		End If
	End Sub

	#End Region

End Class
