' Turns the attribute list of one window covering into layered drawing regions: rods around the
' frame, an optional grille, the glass and daylight opening, trim, and the fashion body with its
' valance, shadows, slats or panels, bottom, cords, edge tape and controls. DrawMeLayers reads
' every setting from m_AL, falling back to defaults scaled by UomConversionFactor, and computes
' coordinates in a chain where each stage feeds the next: frame offsets give the glass, the glass
' gives the daylight opening, and the control style gives the stack widths that shadows, cords,
' tape and controls then use. Each rectangle comes from DrawRectangleRegen and is textured through
' AddImageToRegion, which uses the nested ImageSettings structure to pick a SetImage overload;
' image names get RelativePath prepended. The method appends LayerContainer objects to the
' caller's oALLayers and also rebuilds the first entry of the shared glass list, or creates one.
Imports ZALDETIA.CommonLibrary.GeneralMath
Imports WeltaRia.Parametrics.Glass
Imports WeltaRia.Parametrics.ConnectorTypes
Imports WeltaRia.Parametrics.GeneralMath.ParametricSegments
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Parametrics.ParametricItem
Imports System.Math
Imports DorroTo.RenderControl.Primes
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports WeltaRia.Parametrics.WindowTypes

Public Class WindowFashion
	Inherits Parametric

	''' <summary>
	''' Nothing means the factor has not been worked out yet. The first read computes it and stores
	''' it for the life of the object, so a LibraryObject attached later does not change it.
	''' </summary>
	Private m_uomConversionFactor As Nullable(Of Single) = Nothing
	Private ReadOnly Property UomConversionFactor As Single
		Get
			' The factor starts at 1.0, so a missing LibraryObject or DataAccess leaves every
			' length unscaled, and that 1.0 stays cached. Only an ImperialInches backend replaces
			' it with ConvertInchesToMillimeters(1). DrawMeLayers multiplies each built-in default
			' (3 for rod depth, 2.5 for trim, 10 for the wand, and so on) by this value.
			If Not m_uomConversionFactor.HasValue Then
				m_uomConversionFactor = 1.0
				If Me.LibraryObject IsNot Nothing Then
					If Me.LibraryObject.DataAccess IsNot Nothing Then
						If Me.LibraryObject.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.ImperialInches Then
							m_uomConversionFactor = ConvertInchesToMillimeters(1)
						End If
					End If
				End If
			End If

			Return m_uomConversionFactor
		End Get
	End Property

	Private m_relativePath As String = Nothing
	Public ReadOnly Property RelativePath As String
		Get
			' Unlike the conversion factor, a Nothing result is not cached as final: when
			' DataAccess is missing the field stays Nothing and the lookup runs again on the next
			' read.
			If m_relativePath Is Nothing Then
				If Me.LibraryObject IsNot Nothing Then
					If Me.LibraryObject.DataAccess IsNot Nothing Then
						m_relativePath = Me.LibraryObject.DataAccess.ConfiguratorImagesRelativePath
					End If
				End If
			End If

			Return m_relativePath
		End Get
	End Property

	''' <summary>
	''' Holds the six optional attribute items that describe the texture of one drawn piece (image,
	''' tile mode, tile width and height, colour shading, opacity), each replaced by a default when
	''' its item is Nothing. It is a Structure, so every copy passed to AddImageToRegion is
	''' independent.
	''' </summary>
	Private Structure ImageSettings

		''' <summary>
		''' Joins the configured image name onto the images folder. With relativePath "img" and a
		''' separator of '\', "a.png" becomes "img\a.png" and "\a.png" also becomes "img\a.png", so
		''' no doubled separator is added. A null or blank fileName or relativePath returns fileName
		''' unchanged.
		''' </summary>
		Public Shared Function FormatImageFileString(ByVal fileName As String, ByVal relativePath As String) As String
			If Not String.IsNullOrWhiteSpace(fileName) Then
				If Not String.IsNullOrWhiteSpace(relativePath) Then
					If Not fileName.StartsWith(System.IO.Path.DirectorySeparatorChar) Then
						fileName = relativePath & System.IO.Path.DirectorySeparatorChar & fileName
					Else
						fileName = relativePath & fileName
					End If
				End If
			End If
			Return fileName
		End Function

		''' <summary>
		''' Any argument may be Nothing. Each member then takes its default: empty image, Tile mode,
		''' zero tile size, opacity 1 and Color.Empty shading.
		''' </summary>
		Public Sub New(ByVal image As ParametricItem, ByVal tileMode As ParametricItem, ByVal tileWidth As ParametricItem, ByVal tileHeight As ParametricItem, ByVal colorShading As ParametricItem, ByVal opacity As ParametricItem, ByVal relativePath As String)
			m_image = String.Empty
			If image IsNot Nothing Then
				m_image = FormatImageFileString(image.sB, relativePath)
			End If

			' The mode text is lower-cased before matching, so "FlipXY" gives TileFlipXY. A
			' missing item leaves tmp empty, and that case, like any unknown word, falls to Tile,
			' the same result as "tile".
			Dim tmp As String = String.Empty
			If tileMode IsNot Nothing Then tmp = tileMode.sB.ToLower()
			Select Case tmp
				Case "flipx"
					m_tileMode = WrapMode.TileFlipX
				Case "flipy"
					m_tileMode = WrapMode.TileFlipY
				Case "flipxy"
					m_tileMode = WrapMode.TileFlipXY
				Case "tile"
					m_tileMode = WrapMode.Tile
				Case "clamp"
					m_tileMode = WrapMode.Clamp
				Case Else
					m_tileMode = WrapMode.Tile
			End Select

			' Zero stands for "tile size not given". IsTileSizeSet tests for it, and
			' AddImageToRegion then uses the overloads that take no tile size.
			m_tileWidth = 0
			If tileWidth IsNot Nothing Then m_tileWidth = tileWidth.f

			m_tileHeight = 0
			If tileHeight IsNot Nothing Then m_tileHeight = tileHeight.f

			' Full opacity is the default. It only reaches the region when colour shading is also
			' set, because the other overloads do not take opacity.
			m_opacity = 1
			If opacity IsNot Nothing Then m_opacity = opacity.f

			' Color.Empty marks "no shading". The sB text is parsed with the invariant culture, so
			' names such as "Red" and hex forms such as "#FF0000" are accepted.
			m_color = Color.Empty
			If colorShading IsNot Nothing Then
				If colorShading.sB IsNot Nothing Then
					m_color = CType(New ColorConverter().ConvertFromInvariantString(colorShading.sB), Color)
				End If
			End If
		End Sub

		Private m_image As String
		Public ReadOnly Property Image As String
			Get
				Return m_image
			End Get
		End Property

		Private m_tileMode As WrapMode
		Public ReadOnly Property TileMode As WrapMode
			Get
				Return m_tileMode
			End Get
		End Property

		Private m_tileWidth As Single
		Public ReadOnly Property TileWidth As Single
			Get
				Return m_tileWidth
			End Get
		End Property

		Private m_tileHeight As Single
		Public ReadOnly Property TileHeight As Single
			Get
				Return m_tileHeight
			End Get
		End Property

		Private m_opacity As Single
		Public ReadOnly Property Opacity As Single
			Get
				Return m_opacity
			End Get
		End Property

		Private m_color As Color
		Public ReadOnly Property ColorShading As Color
			Get
				Return m_color
			End Get
		End Property

		''' <summary>
		''' Only the image name is checked. AddImageToRegion does nothing for settings that are not
		''' valid, so a piece with no image keeps just its outline.
		''' </summary>
		Public ReadOnly Property IsValid As Boolean
			Get
				Return Not String.IsNullOrWhiteSpace(m_image)
			End Get
		End Property

		''' <summary>
		''' Both dimensions must be non-zero. A negative value still counts as set.
		''' </summary>
		Public ReadOnly Property IsTileSizeSet As Boolean
			Get
				If m_tileWidth = 0 OrElse m_tileHeight = 0 Then Return False
				Return True
			End Get
		End Property

		''' <summary>
		''' Color.Empty is distinct from any parsed colour, including a named "Transparent". Any
		''' parsed shading therefore selects the shading overloads.
		''' </summary>
		Public ReadOnly Property IsUsingColorShading As Boolean
			Get
				Return m_color <> Color.Empty
			End Get
		End Property
	End Structure

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Appends layers to oALLayers in a fixed order: Outside Of Frame, then Grille (optional), then
	''' Glass and Daylight Opening (both only when the glass fits inside the frame), then Trim,
	''' Window Fashion and Controls. The value returned is alDrawings, which this method creates
	''' empty and never fills; all output goes through oALLayers and the shared glass list.
	''' </summary>
	Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
		Dim alDrawings As New ArrayList
		'************************************************
		'If no shared glass parametric is available create
		'it so that you can add glass panels
		'NOTE: Panels will be automaticaly added to 
		'local glass pc when glass is returned
		Dim bNewGlass As Boolean
		' After these lines bNewGlass is True whenever the shared list was missing or empty. In
		' that case a new Glass is built later and appended; otherwise glass(0) is reused and
		' overwritten in place.
		If glass Is Nothing Then glass = New GlassList : bNewGlass = True
		If glass.Count > 0 Then
			bNewGlass = False
		Else
			bNewGlass = True
		End If

		'Get Frame sizes
		Dim fFrameWidth As Single = m_AL("Frame Width").f
		Dim fFrameHeight As Single = m_AL("Frame Height").f
		Dim fWindowWidth As Single = fFrameWidth
		Dim fWindowHeight As Single = fFrameHeight

		'Draw Window fashion on Layer
		Dim colorGlass As Color = Nothing
		Dim fillGlass As PrimeFill = Nothing
		Dim fStartX As Single = Me.m_AL("StartX").f
		Dim fStartY As Single = Me.m_AL("StartY").f
		Dim fShowGlass As Boolean = True

		Dim fShowGrilles As Boolean = True

		'Get window type
		Dim fFrameStartX As Single = fStartX
		Dim fFrameStartY As Single = fStartY

		'************************************************
		'May need to adjust frame size based on mount type
		Dim fOutsideMountOffset As Single = 3 * Me.UomConversionFactor
		' The rods are drawn rod_depth / 2 thick, so 1.5 units at a factor of 1.
		Dim rod_depth As Single = 3 * UomConversionFactor
		If Me.m_AL("OutsideMountOffset") IsNot Nothing Then
			fOutsideMountOffset = Me.m_AL("OutsideMountOffset").f
		End If

		If Me.m_AL("MountType") IsNot Nothing Then
			If Me.m_AL("MountType").sB = "Outside" Then
				fWindowWidth = fFrameWidth - (2 * fOutsideMountOffset)
				fFrameStartX = fStartX + fOutsideMountOffset
				fWindowHeight = fFrameHeight - fOutsideMountOffset
			End If
		End If

		' Only the text "false", in any case, hides the glass: the daylight opening is then drawn
		' transparent with no fill. A missing entry or any other text gives a white colour fill.
		If Me.m_AL("ShowGlass") IsNot Nothing AndAlso Me.m_AL("ShowGlass").sB.ToLower() = "false" Then
			fShowGlass = False
			colorGlass = Color.Transparent
			fillGlass = PrimeFill.None
		Else
			colorGlass = Color.White
			fillGlass = PrimeFill.Color
		End If

		If Me.m_AL("ShowGrilles") IsNot Nothing Then
			' When the entry is missing, grilles stay on. Any text other than "false" (any case)
			' also leaves them on.
			fShowGrilles = Me.m_AL("ShowGrilles").sB.ToLower() <> "false"
		End If

		'*****************************************************
		'Get the Simulated Arch attributes and draw accordingly
		Dim bSimulatedArch As Boolean = False
		Dim fSimulatedArchRadius As Single = 0
		Dim fSimulatedArchSpacing As Single = 0
		' An arch is drawn only for the exact text "Yes". The radius is raised to at least the
		' window width, so for a 30-wide window a configured radius of 20 becomes 30. As long as
		' the daylight opening is no wider than twice the radius, this keeps the square root and
		' Acos below defined.
		If Me.m_AL("Simulated Arch") IsNot Nothing Then
			If Me.m_AL("Simulated Arch").sB = "Yes" Then
				bSimulatedArch = True
				If Me.m_AL("Simulated Arch Radius") IsNot Nothing Then fSimulatedArchRadius = Me.m_AL("Simulated Arch Radius").f
				If fSimulatedArchRadius < fWindowWidth Then fSimulatedArchRadius = fWindowWidth
				If Me.m_AL("Simulated Arch Spacing") IsNot Nothing Then fSimulatedArchSpacing = Me.m_AL("Simulated Arch Spacing").f
			End If
		End If

		'Get glass position
		Dim fGlassSillOffset As Single
		Dim fGlassLeftSideOffset As Single
		Dim fGlassRightSideOffset As Single
		Dim fGlassHeadOffset As Single

		' Glass offsets are read only when a sill offset exists; otherwise all four stay 0 and the
		' glass coincides with the window edges. A single "Glass Side Offset" sets both sides.
		' Without it, the left and right entries are read separately, and the head entry is always
		' read, none of them checked for Nothing.
		If Me.m_AL("Glass Sill Offset") IsNot Nothing Then
			fGlassSillOffset = Me.m_AL("Glass Sill Offset").f

			If Me.m_AL("Glass Side Offset") Is Nothing Then
				fGlassLeftSideOffset = Me.m_AL("Glass Left Side Offset").f
				fGlassRightSideOffset = Me.m_AL("Glass Right Side Offset").f
			Else
				fGlassLeftSideOffset = Me.m_AL("Glass Side Offset").f
				fGlassRightSideOffset = fGlassLeftSideOffset
			End If

			fGlassHeadOffset = Me.m_AL("Glass Head Offset").f

		End If

		'Get daylight opening position
		Dim fDOSillOffsetFromGlass As Single
		Dim fDOLeftSideOffsetFromGlass As Single
		Dim fDORightSideOffsetFromGlass As Single
		Dim fDOHeadOffsetFromGlass As Single

		' Two naming schemes are accepted for the same four offsets, and the "Glass to Daylight
		' Opening" names win when both exist. Within a scheme, a shared side entry overrides the
		' separate left and right entries, as with the glass offsets.
		If Not IsNothing(Me.m_AL("Glass to Daylight Opening Sill Offset")) Then
			fDOSillOffsetFromGlass = Me.m_AL("Glass to Daylight Opening Sill Offset").f

			If Me.m_AL("Glass to Daylight Opening Side Offset") Is Nothing Then
				fDOLeftSideOffsetFromGlass = Me.m_AL("Glass to Daylight Opening Left Side Offset").f
				fDORightSideOffsetFromGlass = Me.m_AL("Glass to Daylight Opening Right Side Offset").f
			Else
				fDOLeftSideOffsetFromGlass = Me.m_AL("Glass to Daylight Opening Side Offset").f
				fDORightSideOffsetFromGlass = fDOLeftSideOffsetFromGlass
			End If

			fDOHeadOffsetFromGlass = Me.m_AL("Glass to Daylight Opening Head Offset").f

		ElseIf Me.m_AL("Daylight Opening Sill Offset from Glass") IsNot Nothing Then
			fDOSillOffsetFromGlass = Me.m_AL("Daylight Opening Sill Offset from Glass").f

			If Me.m_AL("Daylight Opening Side Offset from Glass") Is Nothing Then
				fDOLeftSideOffsetFromGlass = Me.m_AL("Daylight Opening Left Side Offset from Glass").f
				fDORightSideOffsetFromGlass = Me.m_AL("Daylight Opening Right Side Offset from Glass").f
			Else
				fDOLeftSideOffsetFromGlass = Me.m_AL("Daylight Opening Side Offset from Glass").f
				fDORightSideOffsetFromGlass = fDOLeftSideOffsetFromGlass
			End If

			fDOHeadOffsetFromGlass = Me.m_AL("Daylight Opening Head Offset from Glass").f

		End If

		'GLASS
		Dim fGlassStartX As Single = fFrameStartX + fGlassLeftSideOffset
		Dim fGlassStartY As Single = fFrameStartY + fGlassSillOffset
		Dim fGlassEndX As Single = fFrameStartX + fWindowWidth - fGlassRightSideOffset
		Dim fGlassEndY As Single = fFrameStartY + fWindowHeight - fGlassHeadOffset

		'DAYLIGHT OPENING
		Dim fDOStartX As Single = fGlassStartX + fDOLeftSideOffsetFromGlass
		Dim fDOStartY As Single = fGlassStartY + fDOSillOffsetFromGlass
		Dim fDOEndX As Single = fGlassEndX - fDORightSideOffsetFromGlass
		Dim fDOEndY As Single = fGlassEndY - fDOHeadOffsetFromGlass

		'Draw outside of frame
		' Create and add new Primes container 
		Dim l1 As New LayerContainer("Outside Of Frame")

		'Add the frame layer
		Dim fBtmX As Single 'Lower Left X coordinte of outside frame rectangle
		Dim fBtmY As Single 'Lower left Y coordinate of outside frame rectangle
		Dim fTopX As Single 'Upper Right X coordinate of outside frame rectangle
		Dim fTopY As Single 'Upper Right Y coordinate of outside frame rectangle
		' When OS frame offsets are present, a white-outlined rectangle inset by them is added to
		' the frame layer. Otherwise the corner values are just the window bounds and no rectangle
		' is added.
		If Not Me.m_AL("OS Frame Sill Offset") Is Nothing Then
			fBtmX = fFrameStartX + Me.m_AL("OS Frame Left Side Offset").f
			fBtmY = fFrameStartY + Me.m_AL("OS Frame Sill Offset").f
			fTopX = fFrameStartX + fWindowWidth - Me.m_AL("OS Frame Right Side Offset").f
			fTopY = fFrameStartY + fWindowHeight - Me.m_AL("OS Frame Head Offset").f
			l1.AddPrime(Me.DrawRectangleRegen(fBtmX, fBtmY, fTopX - fBtmX, fTopY - fBtmY, Color.White, 0))
		Else
			fBtmX = fFrameStartX
			fBtmY = fFrameStartY
			fTopX = fWindowWidth + fFrameStartX
			fTopY = fWindowHeight + fFrameStartY
		End If

		'Clear the draw region for each section
		Dim regn As DrawRegion = Nothing

		'**************************************************************
		Dim imgSettings As WindowFashion.ImageSettings = Nothing
		' One settings object textures all four rods, so they share the OutsideFrame image, tiling
		' and shading.
		imgSettings = New WindowFashion.ImageSettings(Me.m_AL("OutsideFrameImage"), Me.m_AL("OutsideFrameTileMode"), Me.m_AL("OutsideFrameTileWidth"), Me.m_AL("OutsideFrameTileHeight"), Me.m_AL("OutsideFrameColorShading"), Me.m_AL("OutsideFrameOpacity"), Me.RelativePath)

		'Defined 4 rectangles so the x num of left stack is not an issue
		'Left Rod
		regn = Me.DrawRectangleRegen(fDOStartX, fFrameStartY, -rod_depth / 2, fWindowHeight, Color.Transparent, 0)
		AddImageToRegion(regn, imgSettings)
		l1.AddPrime(regn)

		'Right Rod
		regn = Me.DrawRectangleRegen(fDOEndX, fFrameStartY, rod_depth / 2, fWindowHeight, Color.Transparent, 0)
		AddImageToRegion(regn, imgSettings)
		l1.AddPrime(regn)

		'Top rod
		regn = Me.DrawRectangleRegen(fFrameStartX, fFrameStartY, fWindowWidth, rod_depth / 2, Color.Transparent, 0)
		AddImageToRegion(regn, imgSettings)
		l1.AddPrime(regn)

		'Bottom rod
		regn = Me.DrawRectangleRegen(fFrameStartX, fFrameStartY + fDOEndY, fWindowWidth, rod_depth / 2, Color.Transparent, 0)
		AddImageToRegion(regn, imgSettings)
		l1.AddPrime(regn)

		oALLayers.Add(l1)

		''******************************************
		'Draw the GrommetRib or Grille here
		If fShowGrilles Then
			' The grille is a 0.1-unit square at the frame origin that carries only the
			' GrilleImage path. It bypasses ImageSettings, so no tile, shading or opacity
			' attributes apply to it, and an empty sB skips the layer entirely.
			If Not Me.m_AL("GrilleImage") Is Nothing Then
				If Not String.IsNullOrEmpty(Me.m_AL("GrilleImage").sB) Then
					Dim ribLayer As New LayerContainer("Grille")
					regn = Me.DrawRectangleRegen(fFrameStartX, fFrameStartY, 0.1F * UomConversionFactor, 0.1F * UomConversionFactor, Color.Transparent, 0)
					regn.SetImage(WindowFashion.ImageSettings.FormatImageFileString(Me.m_AL("GrilleImage").sB, Me.RelativePath))
					ribLayer.AddPrime(regn)
					oALLayers.Add(ribLayer)

				End If
			End If
		End If

		''******************************************
		'DRAW THE GLASS GROUP IF IT'S INSIDE THE FRAME
		If fGlassStartX > fFrameStartX And fGlassStartY > fFrameStartY And fGlassEndX < fFrameStartX + fWindowWidth And fGlassEndY < fFrameStartY + fWindowHeight Then
			Dim l As New LayerContainer("Glass")
			l.AddPrime(Me.DrawRectangleRegen(fGlassStartX, fGlassStartY, fGlassEndX - fGlassStartX, fGlassEndY - fGlassStartY, Color.Transparent, 0))
			oALLayers.Add(l)

			'******************************************
			'DRAW THE DAYLIGHT OPENING
			Dim ldo As New LayerContainer("Daylight Opening")
			If Not bSimulatedArch Then
				ldo.AddPrime(Me.DrawRectangleRegen(fDOStartX, fDOStartY, fDOEndX - fDOStartX, fDOEndY - fDOStartY, colorGlass, fillGlass))
			Else
				' In the arch case the plain rectangle is only an outline with fill 0. The filled
				' shape is drPrimaryDO, whose flat top is replaced by an arc.
				Dim drPrimaryDO As New DrawRegion(fillGlass)
				ldo.AddPrime(Me.DrawRectangleRegen(fDOStartX, fDOStartY, fDOEndX - fDOStartX, fDOEndY - fDOStartY, colorGlass, 0))
				' The circle's centre is at the opening's mid X and at fDOEndY - spacing - radius,
				' and fBaseDOY is where the circle meets the side lines. With an opening 30 wide,
				' radius 30, spacing 0 and fDOEndY 50, the centre Y is 20 and the base is 20 +
				' Sqrt(900 - 225), about 45.98. The angles come out as Acos(15/30), which is 60
				' degrees in radians, and 120 degrees, giving a 60-degree arc between the two
				' sides.
				Dim fBaseDOY As Single = (fDOEndY - fSimulatedArchSpacing - fSimulatedArchRadius + Sqrt((fSimulatedArchRadius ^ 2) - (((fDOEndX - fDOStartX) / 2) ^ 2)))
				Dim angle1 As Single = Acos(((fDOEndX - fDOStartX) / 2) / fSimulatedArchRadius)
				Dim angle2 As Single = System.Math.PI - angle1
				' The outline goes up the left side to the arch base, then along the arc, down the
				' right side, and back along the bottom, closing the region.
				drPrimaryDO.AddLine(fDOStartX, fDOStartY, fDOStartX, fBaseDOY)
				drPrimaryDO.AddArc(fDOStartX + ((fDOEndX - fDOStartX) / 2), fDOEndY - fSimulatedArchSpacing - fSimulatedArchRadius, fSimulatedArchRadius, angle1, angle2 - angle1)
				drPrimaryDO.AddLine(fDOEndX, fBaseDOY, fDOEndX, fDOStartY)
				drPrimaryDO.AddLine(fDOEndX, fDOStartY, fDOStartX, fDOStartY)
				ldo.AddPrime(drPrimaryDO)
			End If
			oALLayers.Add(ldo)

			'create glass parametric (if necessary)
			'store local glass back to shared glass global
			Dim g As Glass
			If bNewGlass Then
				g = New Glass
			Else
				g = glass(0)
			End If
			g.oPC.ClearPrimes()
			g.GlassSegments.Clear()
			g.DOSegments.Clear()
			g.GlassShape = WindowTypes.LeftSideOpening
			g.StartX = fGlassStartX
			g.StartY = fGlassStartY
			g.Width = fGlassEndX - fGlassStartX
			g.Height = fGlassEndY - fGlassStartY
			' The glass edges are added as left, top, right and bottom, starting at the lower-left
			' corner. This is the same traversal DrawRectangleRegen uses.
			g.GlassSegments.AddLineSegment(fGlassStartX, fGlassStartY, fGlassStartX, fGlassEndY)
			g.GlassSegments.AddLineSegment(fGlassStartX, fGlassEndY, fGlassEndX, fGlassEndY)
			g.GlassSegments.AddLineSegment(fGlassEndX, fGlassEndY, fGlassEndX, fGlassStartY)
			g.GlassSegments.AddLineSegment(fGlassEndX, fGlassStartY, fGlassStartX, fGlassStartY)

			g.DOStartX = fDOStartX
			g.DOStartY = fDOStartY
			g.DOWidth = fDOEndX - fDOStartX
			g.DOHeight = fDOEndY - fDOStartY
			If Not bSimulatedArch Then
				g.DOSegments.AddLineSegment(fDOStartX, fDOStartY, fDOStartX, fDOEndY)
				g.DOSegments.AddLineSegment(fDOStartX, fDOEndY, fDOEndX, fDOEndY)
				g.DOSegments.AddLineSegment(fDOEndX, fDOEndY, fDOEndX, fDOStartY)
				g.DOSegments.AddLineSegment(fDOEndX, fDOStartY, fDOStartX, fDOStartY)
			Else
				' For an arch, the recorded opening height loses the arch spacing, and the
				' segments copy the drawn region, with the arc stored as a radius segment.
				' fBaseDOY and the angles are recomputed with the same formulas as above, so the
				' stored shape matches the drawn one.
				g.DOHeight -= fSimulatedArchSpacing
				Dim fBaseDOY As Single = (fDOEndY - fSimulatedArchSpacing - fSimulatedArchRadius + Sqrt((fSimulatedArchRadius ^ 2) - (((fDOEndX - fDOStartX) / 2) ^ 2)))
				Dim angle1 As Single = Acos(((fDOEndX - fDOStartX) / 2) / fSimulatedArchRadius)
				Dim angle2 As Single = System.Math.PI - angle1
				g.DOSegments.AddLineSegment(fDOStartX, fDOStartY, fDOStartX, fBaseDOY)
				g.DOSegments.AddRadiusSegment(fSimulatedArchRadius, fDOStartX + ((fDOEndX - fDOStartX) / 2), fDOEndY - fSimulatedArchSpacing - fSimulatedArchRadius, angle1, angle2 - angle1)
				g.DOSegments.AddLineSegment(fDOEndX, fBaseDOY, fDOEndX, fDOStartY)
				g.DOSegments.AddLineSegment(fDOEndX, fDOStartY, fDOStartX, fDOStartY)
			End If
			' Only a new Glass needs adding. A reused entry is already glass(0).
			If bNewGlass Then glass.Add(g)
		End If

		''******************************************
		'Draw Window Trim around the frame
		Dim trimlayer As New LayerContainer("Trim")
		Dim fTrimWidth As Single = 2.5F * Me.UomConversionFactor
		If Me.m_AL("TrimWidth") IsNot Nothing Then fTrimWidth = Me.m_AL("TrimWidth").f
		Dim strWindowPosition As String = ""
		' Trim depends on WindowPosition. "Left" adds the left-side pieces, "Right" adds the
		' right-side pieces and "None" adds both. Any present value, even unrecognised text, adds
		' the upper and bottom edges. A missing entry leaves strWindowPosition empty, which adds
		' no trim pieces (the empty Trim layer is still appended) and also suppresses the valance
		' end pieces further down.
		If Me.m_AL("WindowPosition") IsNot Nothing Then
			strWindowPosition = Me.m_AL("WindowPosition").sB
			If strWindowPosition = "Left" OrElse strWindowPosition = "None" Then 'IF CEILING MOUNTED DON'T INCLUDE SIDES
				'Left Side
				regn = Me.DrawRectangleRegen(fFrameStartX - fTrimWidth, fFrameStartY - fTrimWidth / 2, fTrimWidth, fWindowHeight + fTrimWidth, Color.Transparent, 0)
				Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimLeftImage"), Me.m_AL("TrimLeftTileMode"), Me.m_AL("TrimLeftTileWidth"), Me.m_AL("TrimLeftTileHeight"), Me.m_AL("TrimLeftColorShading"), Me.m_AL("TrimLeftOpacity"), Me.RelativePath))
				trimlayer.AddPrime(regn)
				'Bottom Left Corner
				regn = Me.DrawRectangleRegen(fFrameStartX - fTrimWidth * 2, fFrameStartY - fTrimWidth, fTrimWidth * 2, fTrimWidth, Color.Transparent, 0)
				Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimBottomLeftImage"), Me.m_AL("TrimBottomLeftTileMode"), Me.m_AL("TrimBottomLeftTileWidth"), Me.m_AL("TrimBottomLeftTileHeight"), Me.m_AL("TrimBottomLeftColorShading"), Me.m_AL("TrimBottomLeftOpacity"), Me.RelativePath))
				trimlayer.AddPrime(regn)
				'Upper Left Corner
				regn = Me.DrawRectangleRegen(fFrameStartX - fTrimWidth, fFrameStartY + fWindowHeight, fTrimWidth, fTrimWidth, Color.Transparent, 0)
				Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimUpperLeftImage"), Me.m_AL("TrimUpperLeftTileMode"), Me.m_AL("TrimUpperLeftTileWidth"), Me.m_AL("TrimUpperLeftTileHeight"), Me.m_AL("TrimUpperLeftColorShading"), Me.m_AL("TrimUpperLeftOpacity"), Me.RelativePath))
				trimlayer.AddPrime(regn)
			End If

			If strWindowPosition = "Right" OrElse strWindowPosition = "None" Then 'IF CEILING MOUNTED DON'T INCLUDE SIDES
				'Right Side
				regn = Me.DrawRectangleRegen(fFrameStartX + fWindowWidth, fFrameStartY - fTrimWidth / 2, fTrimWidth, fWindowHeight + fTrimWidth, Color.Transparent, 0)
				Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimRightImage"), Me.m_AL("TrimRightTileMode"), Me.m_AL("TrimRightTileWidth"), Me.m_AL("TrimRightTileHeight"), Me.m_AL("TrimRightColorShading"), Me.m_AL("TrimRightOpacity"), Me.RelativePath))
				trimlayer.AddPrime(regn)
				'Bottom Right Corner
				regn = Me.DrawRectangleRegen(fFrameStartX + fWindowWidth, fFrameStartY - fTrimWidth, fTrimWidth * 2, fTrimWidth, Color.Transparent, 0)
				Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimBottomRightImage"), Me.m_AL("TrimBottomRightTileMode"), Me.m_AL("TrimBottomRightTileWidth"), Me.m_AL("TrimBottomRightTileHeight"), Me.m_AL("TrimBottomRightColorShading"), Me.m_AL("TrimBottomRightOpacity"), Me.RelativePath))
				trimlayer.AddPrime(regn)
				'Upper Right Corner
				regn = Me.DrawRectangleRegen(fFrameStartX + fWindowWidth, fFrameStartY + fWindowHeight, fTrimWidth, fTrimWidth, Color.Transparent, 0)
				Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimUpperRightImage"), Me.m_AL("TrimUpperRightTileMode"), Me.m_AL("TrimUpperRightTileWidth"), Me.m_AL("TrimUpperRightTileHeight"), Me.m_AL("TrimUpperRightColorShading"), Me.m_AL("TrimUpperRightOpacity"), Me.RelativePath))
				trimlayer.AddPrime(regn)
			End If

			'Upper Edge
			regn = Me.DrawRectangleRegen(fFrameStartX - fTrimWidth / 2, fFrameStartY + fWindowHeight, fWindowWidth + fTrimWidth, fTrimWidth, Color.Transparent, 0)
			Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimUpperImage"), Me.m_AL("TrimUpperTileMode"), Me.m_AL("TrimUpperTileWidth"), Me.m_AL("TrimUpperTileHeight"), Me.m_AL("TrimUpperColorShading"), Me.m_AL("TrimUpperOpacity"), Me.RelativePath))
			trimlayer.AddPrime(regn)

			'Bottom Edge
			regn = Me.DrawRectangleRegen(fFrameStartX - fTrimWidth / 2, fFrameStartY - fTrimWidth, fWindowWidth + fTrimWidth, fTrimWidth, Color.Transparent, 0)
			Me.AddImageToRegion(regn, New ImageSettings(Me.m_AL("TrimBottomImage"), Me.m_AL("TrimBottomTileMode"), Me.m_AL("TrimBottomTileWidth"), Me.m_AL("TrimBottomTileHeight"), Me.m_AL("TrimBottomColorShading"), Me.m_AL("TrimBottomOpacity"), Me.RelativePath))
			trimlayer.AddPrime(regn)
		End If

		oALLayers.Add(trimlayer)

		' Find Layer by name 
		Dim l1_PC As New LayerContainer("Window Fashion")

		'***************************************************
		'Draw the WindowFashion , depending on configuration
		'Get slat size and cord location if option 
		Dim fSlatSize As Single = 2.0F * Me.UomConversionFactor
		If Me.m_AL("SlatSize") IsNot Nothing Then fSlatSize = Me.m_AL("SlatSize").f

		Dim fSlatNumber As Single = 0
		If Me.m_AL("SlatNumber") IsNot Nothing Then
			fSlatNumber = Me.m_AL("SlatNumber").f
		End If

		' The left-stack slat count is used only by the Dual Stack branch of SlidingPanels.
		Dim fSlatNumberLeftStack As Single = 0
		If Me.m_AL("SlatNumberLeftStack") IsNot Nothing Then
			fSlatNumberLeftStack = Me.m_AL("SlatNumberLeftStack").f
		End If
		'*************************************************************************
		'Get slat length. This will be the overall length less valance and bottom
		'Get valance and bottom height if specified
		Dim fValanceTileHeight As Single = 3.0F * Me.UomConversionFactor
		If Me.m_AL("ValanceTileHeight") IsNot Nothing Then fValanceTileHeight = m_AL("ValanceTileHeight").f
		If Me.m_AL("ValanceHeight") IsNot Nothing Then fValanceTileHeight = m_AL("ValanceHeight").f
		Dim fBottomTileHeight As Single = 1.5F * Me.UomConversionFactor
		If Me.m_AL("BottomTileHeight") IsNot Nothing Then fBottomTileHeight = m_AL("BottomTileHeight").f
		If Me.m_AL("BottomHeight") IsNot Nothing Then fBottomTileHeight = m_AL("BottomHeight").f

		Dim fOrientation As String = "Horizontal"
		If Me.m_AL("FashionOrientation") IsNot Nothing Then
			fOrientation = Me.m_AL("FashionOrientation").sB
		End If

		Dim fShadowOverlayImage As String = String.Empty
		If Me.m_AL("ShadowOverlay") IsNot Nothing Then
			fShadowOverlayImage = WindowFashion.ImageSettings.FormatImageFileString(Me.m_AL("ShadowOverlay").sB, Me.RelativePath)
		End If

		Dim fShadowOverlayImageRightStack As String = String.Empty
		If Me.m_AL("ShadowOverlayRightStack") IsNot Nothing Then
			fShadowOverlayImageRightStack = WindowFashion.ImageSettings.FormatImageFileString(Me.m_AL("ShadowOverlayRightStack").sB, Me.RelativePath)
		End If

		' Compressed folds under a stack mechanism are drawn with tiles a quarter of the slat
		' size, for example 0.5 for a 2-unit slat.
		Dim fShadowOverlayImageTileSize As Single = fSlatSize / 4 'Shadow tile is a quarter of the slat size
		'****************************************************************
		'Control Style variables - overrride left stacking behavior with FashionOrientation (ie "Vertical")
		Dim fControlType As String = ""
		Select Case fOrientation
			Case "Horizontal"
				fControlType = "Bottom Up"
			Case "Vertical"
				fControlType = "Left Stack"
		End Select
		If Not Me.m_AL("ControlStyle") Is Nothing Then fControlType = Me.m_AL("ControlStyle").sB

		'Check to see if the panel height has been defined
		Dim fHeight As Single = fFrameHeight 'default height of the panel
		If Me.m_AL("PanelHeight") IsNot Nothing Then
			fHeight = Me.m_AL("PanelHeight").f
		End If

		Dim fExpandingSegmentHeight As Single = 0 'how much vertical room does the expanding part get
		Dim fShadowOverlapLength As Single 'how much shadow overlaps on the valance
		Dim fXStartForSlats As Single 'x coordinate of first slat
		Dim fStackWidth As Single 'width of the window fashion (of the left stack when stacking)
		Dim fStackDistanceFromLeft As Single 'x coordinate of the second stack
		Dim fYSlatControl As Single 'displaces slats for wand control
		Dim fShadowStartX As Single 'x coordinate of the shadow overlap
		Dim fDualStackRightStackWidth As Single 'width of the right stack
		Dim fDualStackRightOverlapLength As Single 'shadow overlap of the right stack
		Dim fDualStackRightShadowStartX As Single 'x coordinate of the shadow overlap of the right stack

		Select Case fControlType
			Case "Bottom Up"
				' the expanding segment will take 4/5 of the height of the window by default
				' but if it holds less than a whole number of slats, its h and y value will increase so that it does
				fStackWidth = fFrameWidth
				' Take frame height 60, panel height 60, valance 3, slat 2 and start Y 0. Then
				' fYSlatControl starts at 12, the expanding height is 48 - 3 = 45, and 45 Mod 2 =
				' 1, so the height becomes 44 and the slats start at 13. The expanding part thus
				' always holds whole slats, and the remainder lifts their bottom.
				fYSlatControl = fFrameStartY + fHeight * 0.2F + (fFrameHeight - fHeight)  'how much the slats will be displaced from bottom. (based on 1/5 of total height where the wand would break)
				fExpandingSegmentHeight = fHeight * 0.8F - fValanceTileHeight
				fShadowOverlapLength = fExpandingSegmentHeight Mod fSlatSize
				fExpandingSegmentHeight = fExpandingSegmentHeight - fShadowOverlapLength
				fYSlatControl = fYSlatControl + fShadowOverlapLength 'if bottom up then the slats start fShadowOverLapLength farther away
				fXStartForSlats = fStartX
			Case "Bottom Up / Top Down"
				' the expanding segment will take 3/5 of the height of the window by default
				' but if it holds less than a whole number of slats, its h and y value will increase so that it does
				fStackWidth = fFrameWidth
				' Take panel height 60, valance 3 and slat 2. The expanding part is 36 - 3 = 33,
				' trimmed to 32, and it is centred vertically at 30 - 16 = 14. Because the height
				' is already a multiple of the slat size, fShadowOverlapLength comes out 0 here.
				fExpandingSegmentHeight = fHeight * 0.6F - fValanceTileHeight 'this holds the number of slats
				fExpandingSegmentHeight = fExpandingSegmentHeight - (fExpandingSegmentHeight Mod fSlatSize)

				'fYSlatControl displaces slats for wand control. 
				'In this case this just moves it to the center becuase it can be controled from the top or bottom
				fYSlatControl = fFrameStartY + (fFrameHeight / 2) - (fExpandingSegmentHeight / 2)

				fShadowOverlapLength = fExpandingSegmentHeight Mod fSlatSize
				fExpandingSegmentHeight = fExpandingSegmentHeight - fShadowOverlapLength
				fYSlatControl = fYSlatControl + fShadowOverlapLength 'if bottom up then the slats start fShadowOverLapLength farther away
				fXStartForSlats = fStartX
			' For Top Down the slat control Y is just the bottom tile height, not offset by the
			' frame start Y.
			Case "Top Down"
				fStackWidth = fFrameWidth
				fYSlatControl = fBottomTileHeight
				fExpandingSegmentHeight = fHeight * 0.8F - fValanceTileHeight
				fExpandingSegmentHeight = fExpandingSegmentHeight - (fExpandingSegmentHeight Mod fSlatSize)
				fXStartForSlats = fStartX
			' Take frame width 40 and slat 3. The stack is 32, and 32 Mod 3 = 2 adds 1 to give 33;
			' the shadow is 4, and 4 Mod 3 = 1 adds 2 to give 6. Both always round up, so an exact
			' multiple such as 30 gains a whole extra slat and becomes 33.
			Case "Left Stack"
				fExpandingSegmentHeight = fFrameHeight
				fStackWidth = fFrameWidth * 0.8F                       'the stack takes 4/5 of the width
				fXStartForSlats = fStartX                              'x for first slat 
				fStackDistanceFromLeft = fXStartForSlats
				fShadowStartX = fStartX
				fShadowOverlapLength = fFrameWidth * 0.1F
				fShadowOverlapLength += fSlatSize - (fShadowOverlapLength Mod fSlatSize)
				fStackWidth += fSlatSize - (fStackWidth Mod fSlatSize) 'make the stack width divisible by fslatsize
			Case "Right Stack"
				fExpandingSegmentHeight = fFrameHeight
				' Take start X 0, frame width 40 and slat 3. The first slat is at 40 - 32 - (8 Mod
				' 3), which is 6, the stack runs 34 to the right edge, and the 6-wide shadow band
				' starts at 34.
				fXStartForSlats = fStartX + fFrameWidth - fFrameWidth * 0.8F - ((fFrameWidth * 0.2F) Mod fSlatSize) 'x for first slat
				fStackWidth = fStartX + fFrameWidth - fXStartForSlats
				fStackDistanceFromLeft = fXStartForSlats
				fShadowOverlapLength = fFrameWidth * 0.1F
				fShadowOverlapLength += fSlatSize - (fShadowOverlapLength Mod fSlatSize)
				fShadowStartX = fStartX + fFrameWidth - fShadowOverlapLength
			' Take frame width 40 and slat 3. The half-width stack of 20 trims to 18 and is
			' centred at X 11. The band at each end is 8 - (8 Mod 3) = 6, which puts the shadow at
			' 17 and leaves it 18 - 12 = 6 long.
			Case "Center Stack"
				fExpandingSegmentHeight = fFrameHeight
				fStackWidth = fFrameWidth * 0.5F
				fStackWidth -= (fStackWidth Mod fSlatSize)
				fXStartForSlats = fStartX + fFrameWidth / 2 - fStackWidth / 2 'x for first slat
				fShadowStartX = fXStartForSlats + ((fFrameWidth * 0.2F) - ((fFrameWidth * 0.2F) Mod fSlatSize))
				fShadowOverlapLength = fStackWidth - ((fFrameWidth * 0.2F) - ((fFrameWidth * 0.2F) Mod fSlatSize)) * 2
				fStackDistanceFromLeft = fXStartForSlats
			' Take frame width 40, slat 3 and no overrides. The left stack is 16, trimmed to 15,
			' with a 3-unit shadow (3.2 trimmed). The right stack is also 15 and starts at 25, and
			' its 3-unit shadow starts at 37.
			Case "Dual Stack"
				Dim fDualStackLeftWidth As Single = fFrameWidth * 0.4F
				If Me.m_AL("DualStackLeftWidth") IsNot Nothing Then fDualStackLeftWidth = Me.m_AL("DualStackLeftWidth").f
				Dim fDualStackRightWidth As Single = fFrameWidth * 0.4F
				If Me.m_AL("DualStackRightWidth") IsNot Nothing Then fDualStackRightWidth = Me.m_AL("DualStackRightWidth").f
				fExpandingSegmentHeight = fFrameHeight
				fStackWidth = fDualStackLeftWidth 'this holds the width of the left stack
				fStackWidth -= (fStackWidth Mod fSlatSize)                    'width of leftstack segment
				fXStartForSlats = fStartX 'x for first slat of left stack
				fShadowStartX = fStartX
				fShadowOverlapLength = fDualStackLeftWidth * 0.2F 'shadow overlap before making divisible by slat size
				fShadowOverlapLength = fShadowOverlapLength - (fShadowOverlapLength Mod fSlatSize) 'shadow overlap on the valance
				fDualStackRightStackWidth = fDualStackRightWidth 'this holds the width of the right stack
				fDualStackRightStackWidth -= (fDualStackRightStackWidth Mod fSlatSize)                    'width of rightstack segment
				fDualStackRightOverlapLength = fDualStackRightWidth * 0.2F                     'shadow overlap before making divisible by slat size
				fDualStackRightOverlapLength -= (fDualStackRightOverlapLength Mod fSlatSize)                    'shadow overlap on the valance
				fDualStackRightShadowStartX = fStartX + fFrameWidth - fDualStackRightOverlapLength   'where to start the right shadow from left
				fStackDistanceFromLeft = fStartX + fFrameWidth - fDualStackRightStackWidth     'where to start the right stack
		End Select
		'****************************************************************************

		' allows us to control overall width of our slats and keep them going inside the frame 
		fStackWidth -= (0.5F * UomConversionFactor)
		fXStartForSlats += (0.25F * UomConversionFactor)
		fStackDistanceFromLeft += (0.25F * UomConversionFactor)

		'***************************************
		'Draw Wand control and block swatch image on top of the cloth - will erase any cloth image Below
		Dim fWandWidth As Single = 10 * Me.UomConversionFactor
		Dim fWandHeight As Single = 10 * Me.UomConversionFactor
		' The swatch is placed 10 units past the stack width, with its Y centred on half the frame
		' height using the wand width.
		Dim fSwatchXStart As Single = fStackWidth + (10 * Me.UomConversionFactor)
		Dim fSwatchYStart As Single = fFrameHeight / 2 - fWandWidth / 2
		'***************************************
		'Valance
		Dim fValanceY As Single = fFrameHeight - fValanceTileHeight   'Lower edge of the valance
		Dim fValanceX As Single = fStartX
		Dim fValanceLength As Single = fFrameWidth
		Dim fValanceWidth As Single = fFrameWidth
		' When both end images exist, the main valance is inset 3 on each side. The 3.5-wide end
		' pieces drawn next then overlap it by 0.5.
		If Me.m_AL("LeftValanceImage") IsNot Nothing AndAlso Me.m_AL("RightValanceImage") IsNot Nothing Then
			fValanceX = fStartX + (3 * Me.UomConversionFactor)
			fValanceWidth = fFrameWidth - (6 * Me.UomConversionFactor)
		End If
		regn = Me.DrawRectangleRegen(fValanceX, fValanceY, fValanceWidth, fValanceTileHeight, Color.Transparent, 0)
		AddImageToRegion(regn, New WindowFashion.ImageSettings(Me.m_AL("ValanceImage"), Me.m_AL("ValanceTileMode"), Me.m_AL("ValanceTileWidth"), Me.m_AL("ValanceTileHeight"), Me.m_AL("ValanceColorShading"), Me.m_AL("ValanceOpacity"), Me.RelativePath))
		l1_PC.AddPrime(regn)
		'*****************************************
		'Only add the Left valance piece if it exists-- if it's a right mount do not include 
		If strWindowPosition = "Left" OrElse strWindowPosition = "None" Then
			regn = Me.DrawRectangleRegen(fStartX, fValanceY, (3.5F * Me.UomConversionFactor), fValanceTileHeight, Color.Transparent, 0)
			AddImageToRegion(regn, New WindowFashion.ImageSettings(Me.m_AL("LeftValanceImage"), Me.m_AL("LeftValanceTileMode"), Me.m_AL("LeftValanceTileWidth"), Me.m_AL("LeftValanceTileHeight"), Me.m_AL("LeftValanceColorShading"), Me.m_AL("LeftValanceOpacity"), Me.RelativePath))
			l1_PC.AddPrime(regn)
		End If
		'*****************************************************
		'Add the right valanace piece if it exists-- if it's left mount, do not include 		
		If strWindowPosition = "Right" OrElse strWindowPosition = "None" Then
			regn = Me.DrawRectangleRegen(fStartX + fValanceLength - (3.5F * Me.UomConversionFactor), fValanceY, (3.5F * Me.UomConversionFactor), fValanceTileHeight, Color.Transparent, 0)
			AddImageToRegion(regn, New WindowFashion.ImageSettings(Me.m_AL("RightValanceImage"), Me.m_AL("RightValanceTileMode"), Me.m_AL("RightValanceTileWidth"), Me.m_AL("RightValanceTileHeight"), Me.m_AL("RightValanceColorShading"), Me.m_AL("RightValanceOpacity"), Me.RelativePath))
			l1_PC.AddPrime(regn)
		End If
		'*********************************************************
		'Draw cutouts for Fire place, or dormer, or sunbursts.....
		Dim fCutoutX As Single = 0
		If Me.m_AL("CutoutX") IsNot Nothing Then fCutoutX = Me.m_AL("CutoutX").f
		Dim fCutoutY As Single = 0
		If Me.m_AL("CutoutY") IsNot Nothing Then fCutoutY = Me.m_AL("CutoutY").f
		Dim fCutoutWidth As Single = 0
		If Me.m_AL("CutoutWidth") IsNot Nothing Then fCutoutWidth = Me.m_AL("CutoutWidth").f
		Dim fCutoutHeight As Single = 0
		If Me.m_AL("CutoutHeight") IsNot Nothing Then fCutoutHeight = Me.m_AL("CutoutHeight").f
		' A cutout reaching below the slat bottom is clipped there while its top edge is kept.
		' With fYSlatControl 13, a bottom tile of 1.5, cutout Y 5 and height 20, the cutout
		' becomes Y 11.5 with height 13.5, so its top stays at 25.
		If fCutoutY < fYSlatControl Then
			fCutoutHeight = fCutoutY + fCutoutHeight - (fYSlatControl - fBottomTileHeight)
			fCutoutY = fYSlatControl - fBottomTileHeight
		End If
		'*****************************
		'SwatchImage
		Dim imgSettingsSwatch As New ImageSettings(Me.m_AL("SwatchImage"), Nothing, Nothing, Nothing, Nothing, Nothing, Me.RelativePath)
		If imgSettingsSwatch.IsValid Then
			regn = Me.DrawRectangleRegen(fSwatchXStart, fSwatchYStart, fWandWidth, fWandHeight, Color.Black, 0)
			AddImageToRegion(regn, imgSettingsSwatch)
			l1_PC.AddPrime(regn)
		End If

		''****************************************************************************************************
		''****************************************************************************************************
		Dim regnFashion As DrawRegion = Nothing
		Dim imageSettingsScifiSlats As ImageSettings = New ImageSettings(Me.m_AL("WindowFashionImage"), Me.m_AL("WindowFashionTileMode"), Me.m_AL("WindowFashionTileWidth"), Me.m_AL("WindowFashionTileHeight"), Me.m_AL("WindowFashionColorShading"), Me.m_AL("WindowFashionOpacity"), Me.RelativePath)
		Dim imageSettingsDoubleShade As New ImageSettings(Me.m_AL("DoubleShadeImage"), Me.m_AL("DoubleShadeTileMode"), Me.m_AL("DoubleShadeTileWidth"), Me.m_AL("DoubleShadeTileHeight"), Me.m_AL("DoubleShadeColorShading"), Me.m_AL("DoubleShadeOpacity"), Me.RelativePath)
		Select Case fOrientation
			Case "Horizontal"
				'DrawFashion  'Added for horizontal option - Cell and Pleat - no control expanding horizontally - fans out?
				If fCutoutHeight > 0 AndAlso fCutoutWidth > 0 Then
					Dim fCutoutSegmentHeight As Single = fFrameHeight
					fCutoutSegmentHeight = fCutoutY + fCutoutHeight
					' *******************************************
					' Draw the small section over the door 
					' *******************************************
					regnFashion = Me.DrawRectangleRegen(fStartX, fCutoutSegmentHeight, fFrameWidth, fFrameHeight - fCutoutSegmentHeight, Color.Transparent, 0)
					Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
					l1_PC.AddPrime(regnFashion)

					'reset the expanded height to the size of the floor opening
					fCutoutSegmentHeight = fCutoutY

					'Draw the wall section to the left of the door
					regnFashion = Me.DrawRectangleRegen(fStartX, fCutoutY, fCutoutX, fCutoutHeight + 0.1F * Me.UomConversionFactor, Color.Transparent, 0)
					Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
					l1_PC.AddPrime(regnFashion)

					'Draw the wall section to the right of the door
					regnFashion = Me.DrawRectangleRegen(fCutoutX + fCutoutWidth, fCutoutY, fFrameWidth - fCutoutX - fCutoutWidth, fCutoutHeight + 1 * Me.UomConversionFactor, Color.Transparent, 0)
					Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
					l1_PC.AddPrime(regnFashion)

					'Draw the wall section below the door
					regnFashion = Me.DrawRectangleRegen(fStartX, fYSlatControl - fBottomTileHeight, fFrameWidth, fCutoutY - fYSlatControl + fBottomTileHeight, Color.Transparent, 0)
					Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
					l1_PC.AddPrime(regnFashion)

					' The double shade covers the upper half of the expanding-plus-bottom height,
					' hanging directly under the valance.
					If imageSettingsDoubleShade.IsValid Then
						'Draw the double shade over the upper half
						regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fFrameHeight - fValanceTileHeight - ((fExpandingSegmentHeight + fBottomTileHeight) / 2), fStackWidth, ((fExpandingSegmentHeight + fBottomTileHeight) / 2), Color.Transparent, 0)
						Me.AddImageToRegion(regnFashion, imageSettingsDoubleShade)
						l1_PC.AddPrime(regnFashion)
					End If
				Else
					'Draw the expanding section
					regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fYSlatControl - fBottomTileHeight, fStackWidth, fExpandingSegmentHeight + fBottomTileHeight, Color.Transparent, 0)
					Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
					l1_PC.AddPrime(regnFashion)

					If imageSettingsDoubleShade.IsValid Then
						'Draw the double shade over the upper half
						regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fFrameHeight - fValanceTileHeight - ((fExpandingSegmentHeight + fBottomTileHeight) / 2), fStackWidth, ((fExpandingSegmentHeight + fBottomTileHeight) / 2), Color.Transparent, 0)
						Me.AddImageToRegion(regnFashion, imageSettingsDoubleShade)
						l1_PC.AddPrime(regnFashion)
					End If
				End If

			Case "Vertical", "SlidingPanels"
				' A Vertical fashion with a slat count takes its width from that count, for
				' example 12 slats of 3 give 36. SlidingPanels keeps the computed stack width
				' here.
				If fOrientation = "Vertical" AndAlso fSlatNumber > 0 Then fStackWidth = fSlatNumber * fSlatSize

				regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fStartY, fStackWidth, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
				Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
				l1_PC.AddPrime(regnFashion)
				' A second panel is drawn only when the second stack start differs from the first
				' slat's X, which for the stack layouts happens in Dual Stack. Its width is the
				' right-stack width.
				If fXStartForSlats <> fStackDistanceFromLeft Then
					regnFashion = Me.DrawRectangleRegen(fStackDistanceFromLeft, fStartY, fDualStackRightStackWidth, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
					Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
					l1_PC.AddPrime(regnFashion)
				End If
			Case "SpecialtyShape"
				regnFashion = Me.DrawRectangleRegen(fStartX, fStartY, fFrameWidth, fFrameHeight, Color.Transparent, 0)
				Me.AddImageToRegion(regnFashion, imageSettingsScifiSlats)
				l1_PC.AddPrime(regnFashion)
		End Select

		' fGrommetTapeHeight is never changed, so the image bottom further down sits at Y 0. The
		' 10-unit overhang is the tile length along the axis that does not follow the slats.
		Dim fGrommetTapeHeight As Single = 0
		Dim fGrommetTapeOverhang As Single = 10 * UomConversionFactor
		Select Case fOrientation
			Case "Horizontal" 'Draw shadow overlay for air migration
				' The horizontal shadow uses tiles 10 wide and one slat tall, so each slat gets
				' one shadow band. A zero or negative slat size skips it.
				If fSlatSize > 0 Then 'just draw shadow if fSlatSize>0
					regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fYSlatControl - fBottomTileHeight, fStackWidth, fExpandingSegmentHeight + fBottomTileHeight, Color.Transparent, 0)
					regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fGrommetTapeOverhang, fSlatSize)
					l1_PC.AddPrime(regnFashion)
				End If
			Case "Vertical"                 'Draw the window fashion -- Fanfold, Accordion, Cell etc.
				Dim fPartSlatSize As Single = fSlatSize
				' Here the slat count overrides both the stack width and fFrameWidth. Every later
				' use of fFrameWidth (cords, valance bottom tape and control positions) then uses
				' this narrower width.
				If fSlatNumber > 0 Then
					fStackWidth = fSlatNumber * fSlatSize
					fFrameWidth = fStackWidth
				End If

				Select Case fControlType
					' The band under the stack mechanism is tiled at a quarter slat width, showing
					' compressed folds. The rest of the stack is tiled at full slat width.
					Case "Left Stack"
						'draw regions, one covering the space where the stack mechanism will cover the fabric, and one from after the mechanism
						regnFashion = Me.DrawRectangleRegen(fShadowStartX, fStartY, fShadowOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fShadowOverlayImageTileSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
						regnFashion = Me.DrawRectangleRegen(fShadowStartX + fShadowOverlapLength, fStartY, fStackWidth - fShadowOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fSlatSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
					' This is the Left Stack arrangement reversed: full-width folds first, then
					' the compressed band at the right edge.
					Case "Right Stack"
						regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fStartY, fStackWidth - fShadowOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fSlatSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
						regnFashion = Me.DrawRectangleRegen(fShadowStartX, fStartY, fShadowOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fShadowOverlayImageTileSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)

					' The compressed band sits in the middle, with full-width folds on each side.
					' The right piece ends at fXStartForSlats + fStackWidth.
					Case "Center Stack"
						'draw regions, one covering the space where the mechanism will cover the fabric
						'and one on each side of the section covering the stack
						regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fStartY, fShadowStartX - fXStartForSlats, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fSlatSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
						regnFashion = Me.DrawRectangleRegen(fShadowStartX, fStartY, fShadowOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fShadowOverlayImageTileSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
						regnFashion = Me.DrawRectangleRegen(fShadowStartX + fShadowOverlapLength, fStartY, fXStartForSlats + fStackWidth - (fShadowStartX + fShadowOverlapLength), fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fSlatSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
					' Each stack gets a compressed band on its outer side: at the left edge for
					' the left stack and at the right edge for the right stack.
					Case "Dual Stack"
						'Draw shadow for left stack
						regnFashion = Me.DrawRectangleRegen(fShadowStartX, fStartY, fShadowOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fShadowOverlayImageTileSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
						regnFashion = Me.DrawRectangleRegen(fShadowStartX + fShadowOverlapLength, fStartY, fStackWidth - fShadowOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fSlatSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)

						'Draw shadow for right stack
						regnFashion = Me.DrawRectangleRegen(fStackDistanceFromLeft, fStartY, fDualStackRightStackWidth - fDualStackRightOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fSlatSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
						regnFashion = Me.DrawRectangleRegen(fDualStackRightShadowStartX, fStartY, fDualStackRightOverlapLength, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fShadowOverlayImageTileSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)

					Case Else
						' Draw regions for no shadow overlay
						regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fStartY, fStackWidth, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
						regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fSlatSize, fGrommetTapeOverhang)
						l1_PC.AddPrime(regnFashion)
				End Select
			Case "SlidingPanels"        'Draw the window fashion horizontal = sliding window fashions
				' At least two panels are needed because the step divides by the count minus one.
				' Take a stack width of 36 and 4 panels: the panel size is 9, the exposed part is
				' 11.25 and the step is (36 - 11.25) / 3 = 8.25. The first pass only moves X by
				' 11.25, and the next three draw panels at 11.25, 19.5 and 27.75, ending at 36.
				If fSlatNumber > 1 Then
					Dim iSlatCount As Integer = 0
					Dim fSpaceExposed As Single
					Dim fOverallOffset As Single
					Dim fPanelX As Single
					fSlatSize = fStackWidth / fSlatNumber
					fSpaceExposed = fSlatSize * 1.25F   'how much under the expanding slat is expose
					fOverallOffset = fSpaceExposed
					fShadowOverlayImageTileSize = (fStackWidth - fSpaceExposed) / (fSlatNumber - 1) 'how much room for the rest of the slats
					fPanelX = fXStartForSlats
					' Left Stack negates the offset and the step and starts at the right edge, so
					' the panels are drawn with negative widths running leftward. Right Stack only
					' switches to the right-stack overlay image.
					If fControlType = "Left Stack" Then
						fOverallOffset = fOverallOffset * -1
						fShadowOverlayImageTileSize = fShadowOverlayImageTileSize * -1
						fPanelX = fXStartForSlats + fStackWidth
					ElseIf fControlType = "Right Stack" Then
						fShadowOverlayImage = fShadowOverlayImageRightStack
					ElseIf fControlType = "Dual Stack" Then
						'left slats move one slat closer. So instead of distributing fSlatNumber slats, you are distributing fSlatNumber-fSlatNumberLeftStack slats
						iSlatCount = fSlatNumber - fSlatNumberLeftStack
						fSlatSize = fStackWidth / fSlatNumberLeftStack
						fSpaceExposed = fSlatSize * 1.25F   'how much under the expanding slat is expose
						fOverallOffset = fSpaceExposed * -1
						fShadowOverlayImageTileSize = ((fStackWidth - fSpaceExposed) / (fSlatNumberLeftStack - 1)) * -1 'how much room for the rest of the slats
						fPanelX = fXStartForSlats + fStackWidth 'start at the right and have it decrease
					End If
					' J is a Single, so a fractional count such as 4.5 runs the loop for J from 1
					' to 4. Pass 1, and in Dual Stack pass SlatNumberLeftStack + 1, only
					' reposition and draw nothing.
					For J As Single = 1 To fSlatNumber
						If J = 1 Then
							fPanelX += fOverallOffset
						ElseIf fSlatNumberLeftStack > 0 AndAlso iSlatCount > 0 AndAlso J = fSlatNumberLeftStack + 1 Then
							'the slats are greater than zero and their number matches the stacknumber+1
							'then we know we are at where the dual stack starts
							fSlatSize = fStackWidth / iSlatCount
							fOverallOffset = fSlatSize * 1.25F
							fPanelX = fStackDistanceFromLeft + fOverallOffset
							fShadowOverlayImage = fShadowOverlayImageRightStack 'stack left of this has stacked right
							fShadowOverlayImageTileSize = ((fStackWidth - fSlatSize * 1.25F) / (fSlatNumber - fSlatNumberLeftStack - 1))
						Else
							regn = Me.DrawRectangleRegen(fPanelX, fStartY, fShadowOverlayImageTileSize, fFrameHeight - fValanceTileHeight, Color.Transparent, 0)
							Me.AddImageToRegion(regn, New WindowFashion.ImageSettings(Me.m_AL("SlatImage"), Me.m_AL("SlatTileMode"), Me.m_AL("SlatTileWidth"), Me.m_AL("SlatTileHeight"), Me.m_AL("SlatColorShading"), Me.m_AL("SlatOpacity"), Me.RelativePath))
							' The overlay call follows the slat image, so each panel gets the
							' SlatImage settings first and then the current overlay image.
							regn.SetImage(fShadowOverlayImage)   'match gap closing shadow overlap, not the shadow overlap from valance to slat top
							l1_PC.AddPrime(regn)
							fPanelX += fShadowOverlayImageTileSize
						End If
					Next J
				End If
		End Select

		'Add bottom
		If fSlatNumber > 0 AndAlso fOrientation = "Horizontal" Then
			If Me.m_AL("BottomImage") Is Nothing Then
				Dim fBottomSlatNumber As Integer = (fFrameHeight / fSlatSize) - fSlatNumber
				Dim fBottomY As Single = fYSlatControl - fBottomTileHeight
				fShadowOverlayImageTileSize = fBottomTileHeight / fBottomSlatNumber
				regnFashion = Me.DrawRectangleRegen(fXStartForSlats, fBottomY, fStackWidth, fBottomTileHeight, Color.Transparent, 0)
				regnFashion.SetImage(fShadowOverlayImage, WrapMode.Tile, fGrommetTapeOverhang, fShadowOverlayImageTileSize)
				l1_PC.AddPrime(regnFashion)
			Else
				'Offset Bottom for Fire Place
				regn = Me.DrawRectangleRegen(fXStartForSlats, fGrommetTapeHeight, fStackWidth, fBottomTileHeight, Color.Transparent, 0)
				Me.AddImageToRegion(regn, New WindowFashion.ImageSettings(Me.m_AL("BottomImage"), Me.m_AL("BottomTileMode"), Me.m_AL("BottomTileWidth"), Me.m_AL("BottomTileHeight"), Me.m_AL("BottomColorShading"), Me.m_AL("BottomOpacity"), Me.RelativePath))
				l1_PC.AddPrime(regn)
			End If
		End If 'fSlatNumber > 0 AndAlso fOrientation = "Horizontal"
		'***************************************************************
		'Add Cords
		'****************************************************************
		Dim fCordOffset As Single = 5 * UomConversionFactor
		If Me.m_AL("CordOffset") IsNot Nothing Then fCordOffset = Me.m_AL("CordOffset").f

		Dim iNumberOfCords As Integer = 0
		' Assigning the value to an Integer rounds it, so 2.5 becomes 2 under the banker's
		' rounding of Visual Basic conversion.
		If Me.m_AL("NumberOfCords") IsNot Nothing Then iNumberOfCords = Me.m_AL("NumberOfCords").f
		Dim fCordThickness As Single = 0.2F * UomConversionFactor
		If Me.m_AL("CordThickness") IsNot Nothing Then fCordThickness = Me.m_AL("CordThickness").f

		Dim fCordBottom As Single = fYSlatControl
		' At least two cords are needed to draw any. The outer two sit fCordOffset in from each
		' frame edge. For width 36, offset 5, thickness 0.2 and 4 cords, they sit at 5 and 30.8,
		' and the two middle cords are spaced 25.8 / 3 = 8.6 apart, at 13.6 and 22.2.
		If iNumberOfCords > 1 Then

			Dim fCordSettings As New WindowFashion.ImageSettings(Me.m_AL("CordImage"), Me.m_AL("CordTileMode"), Me.m_AL("CordTileWidth"), Me.m_AL("CordTileHeight"), Me.m_AL("CordColorShading"), Me.m_AL("CordOpacity"), Me.RelativePath)
			Dim CordSeparationDistance As Single
			CordSeparationDistance = fCordOffset
			' Every cord runs from the bottom of the bottom tile up through the expanding segment,
			' the same vertical span the edge tape uses.
			regn = Me.DrawRectangleRegen(fStartX + CordSeparationDistance, fCordBottom - fBottomTileHeight, fCordThickness, (fExpandingSegmentHeight + fBottomTileHeight), Color.Black, 0)
			Me.AddImageToRegion(regn, fCordSettings)
			l1_PC.AddPrime(regn)

			Dim fRightCordX As Single = fFrameWidth - fCordOffset - fCordThickness
			regn = Me.DrawRectangleRegen(fStartX + fRightCordX, fCordBottom - fBottomTileHeight, fCordThickness, (fExpandingSegmentHeight + fBottomTileHeight), Color.Black, 0)
			Me.AddImageToRegion(regn, fCordSettings)
			l1_PC.AddPrime(regn)


			If iNumberOfCords > 2 Then

				Dim fOverallDistance As Single = fRightCordX - CordSeparationDistance
				Dim fDistanceBetweenCords As Single = (fOverallDistance) / (iNumberOfCords - 1)

				For tempCount As Single = 1 To iNumberOfCords - 2
					'Draw cord from bottom to the swatch height
					regn = Me.DrawRectangleRegen(fStartX + CordSeparationDistance + (fDistanceBetweenCords * tempCount), fCordBottom - fBottomTileHeight, fCordThickness, (fExpandingSegmentHeight + fBottomTileHeight), Color.Black, 0)
					Me.AddImageToRegion(regn, fCordSettings)
					l1_PC.AddPrime(regn)
				Next tempCount
			End If
		End If


		Dim fEdgeTapeWidth As Single = 1 * UomConversionFactor
		If Me.m_AL("EdgeTapeTileWidth") IsNot Nothing Then fEdgeTapeWidth = Me.m_AL("EdgeTapeTileWidth").f
		If Me.m_AL("EdgeTapeThickness") IsNot Nothing Then fEdgeTapeWidth = Me.m_AL("EdgeTapeThickness").f
		Dim fEdgeTapeLocation As String = ""
		If Me.m_AL("EdgeTapeLocation") IsNot Nothing Then fEdgeTapeLocation = Me.m_AL("EdgeTapeLocation").sB
		Dim bValanceSides As Boolean = False
		Dim bValanceBottom As Boolean = False
		Dim bGrommetSides As Boolean = False
		Dim bGrommetBottom As Boolean = False
		' The location text is matched case-insensitively, and unmatched text draws no tape.
		' "blind edges and valance sides" sets every flag except the valance bottom.
		Select Case fEdgeTapeLocation.ToLower()
			Case "valance sides"
				bValanceSides = True
			Case "valance bottom"
				bValanceBottom = True
			Case "valance edges"
				bValanceBottom = True
				bValanceSides = True
			Case "sides", "blind sides"
				bGrommetSides = True
			Case "sides and bottom", "blind edges"
				bGrommetSides = True
				bGrommetBottom = True
			Case "bottom", "blind bottom"
				bGrommetBottom = True
			Case "all sides"
				bValanceSides = True
				bGrommetSides = True
			Case "all bottoms"
				bValanceBottom = True
				bGrommetBottom = True
			Case "all edges"
				bValanceSides = True
				bValanceBottom = True
				bGrommetSides = True
				bGrommetBottom = True
			Case "blind edges and valance sides"
				bValanceSides = True
				bGrommetSides = True
				bGrommetBottom = True
		End Select
		Dim iGrommetTapeSettings As New WindowFashion.ImageSettings(Me.m_AL("EdgeTapeImage"), Me.m_AL("EdgeTapeTileMode"), Me.m_AL("EdgeTapeTileWidth"), Me.m_AL("EdgeTapeTileHeight"), Me.m_AL("EdgeTapeColorShading"), Me.m_AL("EdgeTapeOpacity"), Me.RelativePath)

		If bValanceSides Then
			regn = Me.DrawRectangleRegen(fStartX, fFrameHeight - fValanceTileHeight, fEdgeTapeWidth, fValanceTileHeight, Color.Transparent, 0)
			Me.AddImageToRegion(regn, iGrommetTapeSettings)
			l1_PC.AddPrime(regn)
			' The right valance tape's X is the sum of the first slat's X, the second stack start
			' and the stack width, minus the tape width.
			regn = Me.DrawRectangleRegen(fXStartForSlats + fStackDistanceFromLeft + fStackWidth - fEdgeTapeWidth, fFrameHeight - fValanceTileHeight, fEdgeTapeWidth, fValanceTileHeight, Color.Transparent, 0)
			Me.AddImageToRegion(regn, iGrommetTapeSettings)
			l1_PC.AddPrime(regn)
		End If

		If bValanceBottom Then
			' This strip spans fFrameWidth, which a Vertical fashion with a slat count has already
			' replaced with its stack width.
			regn = Me.DrawRectangleRegen(fStartX, fFrameHeight - fValanceTileHeight, fFrameWidth, fEdgeTapeWidth, Color.Transparent, 0)
			Me.AddImageToRegion(regn, iGrommetTapeSettings)
			l1_PC.AddPrime(regn)
		End If


		' The side tapes follow the slat stack edges rather than the frame. They span the same
		' height as the cords.
		If bGrommetSides Then
			regn = Me.DrawRectangleRegen(fXStartForSlats, fCordBottom - fBottomTileHeight, fEdgeTapeWidth, (fExpandingSegmentHeight + fBottomTileHeight), Color.Transparent, 0)
			Me.AddImageToRegion(regn, iGrommetTapeSettings)
			l1_PC.AddPrime(regn)
			regn = Me.DrawRectangleRegen(fXStartForSlats + fStackWidth - fEdgeTapeWidth, fCordBottom - fBottomTileHeight, fEdgeTapeWidth, (fExpandingSegmentHeight + fBottomTileHeight), Color.Transparent, 0)
			Me.AddImageToRegion(regn, iGrommetTapeSettings)
			l1_PC.AddPrime(regn)
		End If

		If bGrommetBottom Then
			regn = Me.DrawRectangleRegen(fXStartForSlats, fCordBottom - fBottomTileHeight, fStackWidth, fEdgeTapeWidth, Color.Transparent, 0)
			Me.AddImageToRegion(regn, iGrommetTapeSettings)
			l1_PC.AddPrime(regn)
		End If

		' Create and add new Primes container 
		Dim l3_PC As New LayerContainer("Controls")
		'Add tilt control
		'Add cord control

		If fExpandingSegmentHeight > 0 AndAlso fStackWidth > 0 Then
			Dim fTiltControlOffset As Single = 2.5F * UomConversionFactor
			If Me.m_AL("TiltControlOffset") IsNot Nothing Then fTiltControlOffset = Me.m_AL("TiltControlOffset").f
			Dim fOperationControlOffset As Single = 1.5F * UomConversionFactor
			If Me.m_AL("OperationControlOffset") IsNot Nothing Then fOperationControlOffset = Me.m_AL("OperationControlOffset").f
			' Both control lengths default to 80 percent of the expanding height. For example, 44
			' gives 35.2.
			Dim fCordHeight As Single = fExpandingSegmentHeight * 0.8F
			If Me.m_AL("OperationControlLength") IsNot Nothing Then fCordHeight = Me.m_AL("OperationControlLength").f
			Dim fTiltControlHeight As Single = fExpandingSegmentHeight * 0.8F
			If Me.m_AL("TiltControlLength") IsNot Nothing Then fTiltControlHeight = Me.m_AL("TiltControlLength").f
			Dim fOperationControlPosition As String = "Right"
			If Me.m_AL("OperationControlPosition") IsNot Nothing Then fOperationControlPosition = Me.m_AL("OperationControlPosition").sB
			Dim fTiltControlPosition As String = "Left"
			If Me.m_AL("TiltControlPosition") IsNot Nothing Then fTiltControlPosition = Me.m_AL("TiltControlPosition").sB
			Dim fOperationControlOption As String = ""
			If Me.m_AL("OperationControl") IsNot Nothing Then fOperationControlOption = Me.m_AL("OperationControl").sB
			Dim fTiltControlOption As String = ""
			If Me.m_AL("TiltControl") IsNot Nothing Then fTiltControlOption = Me.m_AL("TiltControl").sB
			Dim iCordNumber As Integer
			' Zero cords still give one operation cord. OperationControlCordNumber overrides the
			' count, and its f value is rounded into the Integer.
			If Int(iNumberOfCords) = 0 Then
				iCordNumber = 1
			Else
				iCordNumber = Int(iNumberOfCords)
			End If
			If Me.m_AL("OperationControlCordNumber") IsNot Nothing Then iCordNumber = Me.m_AL("OperationControlCordNumber").f
			Dim fTasselImage As String = ""
			If Me.m_AL("TasselImage") IsNot Nothing Then
				fTasselImage = Me.m_AL("TasselImage").sB
			End If
			Dim fTasselWidth As Single = 1.2F * UomConversionFactor
			If Me.m_AL("TasselWidth") IsNot Nothing Then fTasselWidth = Me.m_AL("TasselWidth").f
			Dim fTasselHeight As Single = 1.2F * UomConversionFactor
			If Me.m_AL("TasselHeight") IsNot Nothing Then fTasselHeight = Me.m_AL("TasselHeight").f

			'***************************************
			Dim imageSettingsTiltControl As New WindowFashion.ImageSettings(Me.m_AL("TiltControlImage"), Me.m_AL("TiltControlTileMode"), Me.m_AL("TiltControlTileWidth"), Me.m_AL("TiltControlTileHeight"), Me.m_AL("TiltControlColorShading"), Me.m_AL("TiltControlOpacity"), Me.RelativePath)
			Dim imageSettingsControlTassel As New WindowFashion.ImageSettings(Me.m_AL("ControlTasselImage"), Me.m_AL("ControlTasselTileMode"), Me.m_AL("ControlTasselTileWidth"), Me.m_AL("ControlTasselTileHeight"), Me.m_AL("ControlTasselColorShading"), Me.m_AL("ControlTasselOpacity"), Me.RelativePath)
			Dim fWandOverallDistance As Single = 0.1F * UomConversionFactor 'how far the wand extends over the screen
			If fTiltControlOption <> "" Then 'draw the device 
				Dim fTiltControlX As Single
				' The position text is matched exactly. Any other value leaves fTiltControlX at 0,
				' an absolute X not offset by fStartX.
				Select Case fTiltControlPosition
					Case "Left"
						fTiltControlX = fStartX + fTiltControlOffset
					Case "Right"
						fTiltControlX = fStartX + fFrameWidth - fTiltControlOffset
					Case "Center"
						fTiltControlX = fStartX + fFrameWidth / 2
				End Select
				' Y grows upward here, as the Top Side comment in DrawRectangleRegen shows. Each
				' control therefore reaches from its lower end at this Y up to the valance's lower
				' edge.
				Dim fTiltControlY As Single = fFrameHeight - fValanceTileHeight - fTiltControlHeight
				Select Case fTiltControlOption
					Case "Wand"
						regn = Me.DrawRectangleRegen(fTiltControlX, fTiltControlY, 0.5F * UomConversionFactor, fTiltControlHeight, Color.Black, 0)
						Me.AddImageToRegion(regn, imageSettingsTiltControl)
						l3_PC.AddPrime(regn)
					' A cord tilt draws two rods, each with a tassel at its lower end. The second
					' rod sits 0.4 to the right and starts 5 units higher, so it is 5 shorter. Its
					' tassel is lowered a further 0.5 from that rod's lower end.
					Case "Cord"
						'Draw tiltcontrol rod
						regn = Me.DrawRectangleRegen(fTiltControlX, fTiltControlY, fWandOverallDistance, fTiltControlHeight, Color.Black, 0)
						Me.AddImageToRegion(regn, imageSettingsTiltControl)
						l3_PC.AddPrime(regn)

						'Draw tilt control tassel
						regn = Me.DrawRectangleRegen(fTiltControlX - fTasselWidth / 2 + fWandOverallDistance / 2, fTiltControlY - fTasselHeight / 2, fTasselWidth, fTasselHeight, Color.Transparent, 0)
						Me.AddImageToRegion(regn, imageSettingsControlTassel)
						l3_PC.AddPrime(regn)

						'draw operation control rod
						regn = Me.DrawRectangleRegen(fTiltControlX + 0.4F * UomConversionFactor, fTiltControlY + 5 * UomConversionFactor, fWandOverallDistance, fTiltControlHeight - 5 * UomConversionFactor, Color.Black, 0)
						Me.AddImageToRegion(regn, imageSettingsTiltControl)
						l3_PC.AddPrime(regn)

						'draw operation control tassel
						regn = Me.DrawRectangleRegen(fTiltControlX + 0.4F * UomConversionFactor - fTasselWidth / 2 + fWandOverallDistance / 2, fTiltControlY + 5 * UomConversionFactor - fTasselHeight / 2 - 0.5F * UomConversionFactor, fTasselWidth, fTasselHeight, Color.Transparent, 0)
						Me.AddImageToRegion(regn, imageSettingsControlTassel)
						l3_PC.AddPrime(regn)
				End Select
			End If
			' The operation control uses the same Left, Right and Center positions as the tilt
			' control, but defaults to Right.
			If fOperationControlOption <> "" Then
				'*****************************
				'draw operation control cord or wand - set image if wand
				Dim fCordX As Single
				Dim iImageSettingsOC As WindowFashion.ImageSettings
				Select Case fOperationControlPosition
					Case "Left"
						fCordX = fStartX + fOperationControlOffset
					Case "Right"
						fCordX = fStartX + fFrameWidth - fOperationControlOffset
					Case "Center"
						fCordX = fStartX + fFrameWidth / 2
				End Select
				Dim fCordY As Single = fFrameHeight - fValanceTileHeight - fCordHeight
				iImageSettingsOC = New WindowFashion.ImageSettings(Me.m_AL("OperationControlImage"), Me.m_AL("OperationControlTileMode"), Me.m_AL("OperationControlTileWidth"), Me.m_AL("OperationControlTileHeight"), Me.m_AL("OperationControlColorShading"), Me.m_AL("OperationControlOpacity"), Me.RelativePath)
				Select Case fOperationControlOption
					Case "Wand", "CordLoop"
						Dim operationControlWidth As Single = 0.5F * UomConversionFactor 'Width of wand
						' A cord loop is drawn twice as wide as a wand: 1 unit against 0.5.
						If fOperationControlOption = "CordLoop" Then operationControlWidth = 1 * UomConversionFactor
						regn = Me.DrawRectangleRegen(fCordX, fCordY, operationControlWidth, fCordHeight, Color.Transparent, 0)
						Me.AddImageToRegion(regn, iImageSettingsOC)
						l3_PC.AddPrime(regn)
					Case "Cord"
						' Each extra cord shifts 0.4 right and hangs 1 unit lower, with its tassel
						' centred on its lower end. With three cords, the X offsets are 0, 0.4 and
						' 0.8 and the lower ends sit at fCordY, fCordY - 1 and fCordY - 2.
						For i As Integer = 0 To iCordNumber - 1
							Dim iOffset As Single = i * 0.4F * UomConversionFactor
							Dim fWandProtrusion As Single = i * UomConversionFactor
							regn = New DrawRegion
							regn = Me.DrawRectangleRegen(fCordX + iOffset, fCordY - fWandProtrusion, fWandOverallDistance, fCordHeight + fWandProtrusion, Color.Black, 0)
							Me.AddImageToRegion(regn, iImageSettingsOC)
							l3_PC.AddPrime(regn)
							regn = Me.DrawRectangleRegen(fCordX + iOffset - fTasselWidth / 2 + fWandOverallDistance / 2, fCordY - fTasselHeight / 2 - fWandProtrusion, fTasselWidth, fTasselHeight, Color.Transparent, 0)
							Me.AddImageToRegion(regn, imageSettingsControlTassel)
							l3_PC.AddPrime(regn)
						Next
				End Select
			End If
		End If 'fExpandingSegmentHeight > 0 AndAlso fStackWidth > 0

		' Both DrawOrder values are set before the layers are appended, so the fashion body (5000)
		' is ordered beneath the controls (6000) regardless of append order.
		l1_PC.DrawOrder = 5000  'force the window fashion drawing to be behind primary controls
		l3_PC.DrawOrder = 6000
		oALLayers.Add(l1_PC)
		oALLayers.Add(l3_PC)

		Return alDrawings

	End Function

	''**********************************************************************
	Private Sub AddImageToRegion(ByVal targetRegion As DrawRegion, ByVal imageSettings As ImageSettings)
		If targetRegion Is Nothing Then Return
		If Not imageSettings.IsValid Then Return
		If imageSettings.IsTileSizeSet Then
			If imageSettings.IsUsingColorShading Then
				targetRegion.SetImage( _
					imageSettings.Image, _
					imageSettings.TileMode, _
					imageSettings.TileWidth, _
					imageSettings.TileHeight, _
					imageSettings.ColorShading, _
					imageSettings.Opacity _
				)
			Else
				targetRegion.SetImage( _
					imageSettings.Image, _
					imageSettings.TileMode, _
					imageSettings.TileWidth, _
					imageSettings.TileHeight _
				)
			End If
		Else
			If imageSettings.IsUsingColorShading Then
				targetRegion.SetImage( _
					imageSettings.Image, _
					imageSettings.ColorShading, _
					imageSettings.Opacity _
				)
			Else
				targetRegion.SetImage( _
				imageSettings.Image _
				)
			End If
		End If
	End Sub
	''' <summary>
	''' Builds a closed four-line outline from the corner (p1x, p1y), going up, across the top, down
	''' and back, with Y growing upward. A negative width or height is simply added, which flips the
	''' rectangle to the left of or below the start point; the left rod uses this. The fill mode
	''' goes to the DrawRegion constructor and the colour to LineColor.
	''' </summary>
	Private Function DrawRectangleRegen(ByVal p1x As Single, ByVal p1y As Single, _
	 ByVal pWidth As Single, ByVal pHeight As Single, _
	 ByVal linecolor As Color, ByVal eFill As PrimeFill) As DrawRegion
		Dim oDR As New DrawRegion(eFill)
		oDR.LineColor = linecolor

		' Left Side 
		oDR.AddLine(p1x, p1y, p1x, p1y + pHeight)
		' Top Side 
		oDR.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight)
		' Right Side 
		oDR.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y)
		' Bottom Side 
		oDR.AddLine(p1x + pWidth, p1y, p1x, p1y)

		Return oDR

	End Function

End Class
