' Models a glass pane as a shape parametric that can carry a separate daylight opening shape
' inside it. Drawing appends the opening after the pane, and InsideComponent exposes the opening
' when one is set or the pane itself otherwise. UpdateGlassObject writes the pane and opening
' rectangles into a WeltaRia.Glass as edge segments. Copying brings the opening along with the
' base properties.
Imports DorroTo.RenderControl

#Region " Standard Glass Parametric "

Public Class StandardGlassParametric
    Inherits GeneralShapeParametric

#Region " Declarations "

    ''' <summary>
    ''' Daylight opening inside the pane; it may be Nothing, in which case drawing skips it and
    ''' InsideComponent falls back to the pane.
    ''' </summary>
    Private oDLOComponent As GeneralShapeParametric

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal SourceWindow As WeltaRia.AWindow)
        MyBase.New(SourceWindow)
    End Sub

#End Region

#Region " Public Properties "

    Public Property DaylightOpeningComponent() As GeneralShapeParametric
        Get
            Return oDLOComponent
        End Get
        Set(ByVal value As GeneralShapeParametric)
            ' The value may be Nothing, which clears the component. Setting a component also
            ' forces it to a closed, solid-filled shape.
            oDLOComponent = value
            If Not IsNothing(oDLOComponent) Then
                oDLOComponent.CloseShape = True
                oDLOComponent.FillStyle = Primes.PrimeFill.Solid
            End If
            MyBase.OnPropertyChanged("DaylightOpeningComponent")
        End Set
    End Property

#End Region

#Region " Methods "

    Public Overrides Function ValidForDrawing() As Boolean
        ' Only negative sizes are rejected; a zero width or height still counts as drawable.
        If Me.Width < 0D Then Return False
        If Me.Height < 0D Then Return False

        Return True
    End Function

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oDrawingComponents As ArrayList = MyBase.DrawMeLayers(oALLayers)

        'Standard glass 
        If Not IsNothing(oDLOComponent) Then
            If oDLOComponent.ValidForDrawing Then
                ' The opening is passed Nothing rather than the caller's layer list, and its
                ' drawing components follow the pane's in the result.
                oDrawingComponents.AddRange(oDLOComponent.DrawMeLayers(Nothing))
            End If
        End If

        Return oDrawingComponents
    End Function

#End Region

#Region " Overriden Public Properties "

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            ' Identifies this parametric as standard glass to code that switches on Type.
            Return AdvancedDrawingParametricTypes.StandardGlass
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces the daylight opening only if one already exists. Otherwise,
    ''' value's properties are copied onto this glass.
    ''' </summary>
    Public Overrides Property InsideComponent() As GeneralShapeParametric
        Get
            If Not IsNothing(oDLOComponent) Then
                Return oDLOComponent
            Else
                Return Me
            End If
        End Get
        Set(ByVal value As GeneralShapeParametric)
            If Not IsNothing(oDLOComponent) Then
                oDLOComponent = value
            Else
                MyBase.CopyFromExisting(value)
            End If
        End Set
    End Property

#End Region

#Region " Presentation "

    Public Shadows Sub UpdateGlassObject(ByVal gl As WeltaRia.Glass)
        ' Only rectangular or unspecified shapes are supported; any other shape throws before the
        ' glass object is changed.
        If Me.Shape = ExtendedShapes.Rectangle Or Me.Shape = ExtendedShapes.NotSpecified Then
            'allow for nothing
        Else
            Throw New System.NotImplementedException("StandardGlassParametric.UpdateGlassObject has not been implemented for glass of shape " & Shape.ToString)
        End If

        ' Clears the glass's existing primitives and both segment lists and turns off its drawing
        ' flag before rebuilding both rectangles.
        gl.GlassShape = WeltaRia.WindowTypes.Rectangle
        gl.oPC.ClearPrimes()
        gl.GlassSegments.Clear()
        gl.DOSegments.Clear()
        gl.DrawOrNot = False

        gl.StartX = Me.StartX
        gl.StartY = Me.StartY
        gl.Width = Me.Width
        gl.Height = Me.Height

        ' The bounds are held as Single and come from the values just copied onto the glass.
        Dim dblMinX, dblMinY, dblMaxX, dblMaxY As Single

        dblMinX = gl.StartX
        dblMinY = gl.StartY
        dblMaxX = gl.StartX + gl.Width
        dblMaxY = gl.StartY + gl.Height

        ' The four edges run at minimum X, maximum Y, maximum X, then minimum Y, each starting
        ' where the previous ended, giving a closed loop; e.g. StartX 0, StartY 0, Width 10 and
        ' Height 20 give (0,0)-(0,20)-(10,20)-(10,0)-(0,0).
        gl.GlassSegments.AddLineSegment(dblMinX, dblMinY, dblMinX, dblMaxY)
        gl.GlassSegments.AddLineSegment(dblMinX, dblMaxY, dblMaxX, dblMaxY)
        gl.GlassSegments.AddLineSegment(dblMaxX, dblMaxY, dblMaxX, dblMinY)
        gl.GlassSegments.AddLineSegment(dblMaxX, dblMinY, dblMinX, dblMinY)

        ' Requires a daylight opening to be set; its rectangle is copied and traced the same way
        ' into DOSegments.
        gl.DOStartX = Me.DaylightOpeningComponent.StartX
        gl.DOStartY = Me.DaylightOpeningComponent.StartY
        gl.DOWidth = Me.DaylightOpeningComponent.Width
        gl.DOHeight = Me.DaylightOpeningComponent.Height

        dblMinX = gl.DOStartX
        dblMinY = gl.DOStartY
        dblMaxX = gl.DOStartX + gl.DOWidth
        dblMaxY = gl.DOStartY + gl.DOHeight

        gl.DOSegments.AddLineSegment(dblMinX, dblMinY, dblMinX, dblMaxY)
        gl.DOSegments.AddLineSegment(dblMinX, dblMaxY, dblMaxX, dblMaxY)
        gl.DOSegments.AddLineSegment(dblMaxX, dblMaxY, dblMaxX, dblMinY)
        gl.DOSegments.AddLineSegment(dblMaxX, dblMinY, dblMinX, dblMinY)
    End Sub

#End Region

#Region " Copy "

    Public Overloads Sub CopyFromExisting(ByVal SourceObject As StandardGlassParametric)
        MyBase.CopyFromExisting(DirectCast(SourceObject, AAdvacnedDrawingParametric))

        ' The copy shares the source's daylight opening object rather than a clone of it. A
        ' source without one leaves this glass without one.
        Me.DaylightOpeningComponent = SourceObject.DaylightOpeningComponent
    End Sub

    ''' <summary>
    ''' Returns a StandardGlassParametric built through CopyFromExisting, so the copy carries the
    ''' base properties and the daylight opening.
    ''' </summary>
    Public Overloads Function Clone() As StandardGlassParametric
        Dim oSGP As New StandardGlassParametric
        oSGP.CopyFromExisting(Me)
        Return oSGP
    End Function

#End Region

End Class

#End Region
