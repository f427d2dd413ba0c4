Imports WeltaRia.Interface

''' <summary>
''' Represents a foundational component that can be dimensioned for a particular template
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ADimensioningTemplateComponent
    Implements IDimensioningTemplateComponent

#Region " Interface "

    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'No Op
    End Sub

    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <param name="NewComponent">Represents the component for this Dimension</param>
    ''' <param name="NewAlignmentOption">Represents the candidate component alignment</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewComponent As IComponent, _
                   ByVal NewAlignmentOption As ComponentAlignmentOptions)
        ' The default constructor runs first, then both arguments are applied through the
        ' property setters.
        Me.New()
        Me.Component = NewComponent
        Me.AlignmentOption = NewAlignmentOption
    End Sub

#End Region

#Region " Properties "

    Private oComponent As IComponent = Nothing

    ''' <summary>
    ''' Represents the component for this Dimension
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Component() As IComponent Implements IDimensioningTemplateComponent.Component
        Get
            Return oComponent
        End Get
        Set(ByVal value As IComponent)
            ' This is a reference comparison. Unlike the measurement classes, these setters
            ' raise no change notification.
            If oComponent IsNot value Then
                oComponent = value

            End If
        End Set
    End Property

    ''' <summary>
    ''' Without arguments, the alignment defaults to ModifyStartEnd and the component is
    ''' Nothing.
    ''' </summary>
    Private oAlignmentOption As ComponentAlignmentOptions = ComponentAlignmentOptions.ModifyStartEnd

    ''' <summary>
    ''' Represents the candidate component alignment
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AlignmentOption() As ComponentAlignmentOptions Implements IDimensioningTemplateComponent.AlignmentOption
        Get
            Return oAlignmentOption
        End Get
        Set(ByVal value As ComponentAlignmentOptions)
            If oAlignmentOption <> value Then
                oAlignmentOption = value

            End If
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Represents a Dimensioning template component
''' </summary>
''' <remarks></remarks>
Public Class DimensioningTemplateComponent
    Inherits ADimensioningTemplateComponent

#Region " Public Interface "

    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'No Op
    End Sub

    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <param name="NewComponent">Represents the component for this Dimension</param>
    ''' <param name="NewAlignmentOption">Represents the candidate component alignment</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewComponent As IComponent, _
                   ByVal NewAlignmentOption As ComponentAlignmentOptions)
        ' Both arguments are forwarded unchanged to the base constructor.
        MyBase.New(NewComponent, NewAlignmentOption)
    End Sub

#End Region

End Class
