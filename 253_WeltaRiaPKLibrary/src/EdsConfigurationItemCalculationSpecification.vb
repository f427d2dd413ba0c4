#Region " EDS Configuration Item Calculation Specificationn "

''' <summary>
''' Represents the calculation specificatio of a configuration item
''' </summary>
''' <remarks></remarks>
Public Class EdsConfigurationItemCalculationSpecification
    Inherits ACalculationSpecification

#Region " Interface "

    ''' <summary>
    ''' Creates a new instance of the object
    ''' </summary>
    ''' <param name="NewAssignedADP"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Each offset starts as its own new instance. The setters below replace the instance
    ''' rather than copying values into it.
    ''' </summary>
    Private mPrefit As New OffsetSettings

    ''' <summary>
    ''' Represents the prefit gap between the EDS configuration item and the mates
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Prefit() As OffsetSettings
        Get
            Return mPrefit
        End Get
        Set(ByVal value As OffsetSettings)
            mPrefit = value
        End Set
    End Property

    Private mNominalToActual As New OffsetSettings

    ''' <summary>
    ''' Rrepresents the adder required to insure the nomial item meets the actual slab/wall
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NominalToStandardSlab() As OffsetSettings
        Get
            Return mNominalToActual
        End Get
        Set(ByVal value As OffsetSettings)
            mNominalToActual = value
        End Set
    End Property

    Private mCutDown As New OffsetSettings

    ''' <summary>
    ''' Represents the size reduction of the EDS item to insure it fits within the actual wall/slab
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CutDown() As OffsetSettings
        Get
            Return mCutDown
        End Get
        Set(ByVal value As OffsetSettings)
            mCutDown = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the full adder required to insure the item fits the opening or slab/wall
    ''' </summary>
    ''' <param name="includePrefit"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NominalToSlab(ByVal includePrefit As Boolean) As OffsetSettings
        Get
            ' Worked example: nominal-to-actual 0.5 plus cut down 0.25 gives 0.75. With
            ' includePrefit, a prefit of 0.125 is subtracted, giving 0.625.
            Dim adder As OffsetSettings = mNominalToActual + mCutDown
            If includePrefit Then
                adder -= mPrefit
            End If
            Return adder
        End Get
    End Property

#End Region

#Region " IClonable Interface "

    ''' <summary>
    ''' Overridden to ensure proper typing
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetClonedInstance() As ACalculationSpecification
        ' Only the assigned ADP is passed here, so the offsets start as new defaults until
        ' CopyFromExisting fills them.
        Return New EdsConfigurationItemCalculationSpecification(Me.AssignedADP)
    End Function

    ''' <summary>
    ''' Overridden to ensure all members are properly copied
    ''' </summary>
    ''' <param name="SourceObject"></param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As ACalculationSpecification)
        MyBase.CopyFromExisting(SourceObject)

        'Copy the members that are local to this object
        Dim cSource As EdsConfigurationItemCalculationSpecification = TryCast(SourceObject, EdsConfigurationItemCalculationSpecification)
        ' When the source is another type, only the base members are copied and these offsets
        ' keep their current values.
        If Not cSource Is Nothing Then
            ' Values are copied into this object's existing offsets instead of taking the
            ' source's instances.
            mNominalToActual.CopyFromExisting(cSource.NominalToStandardSlab)
            mPrefit.CopyFromExisting(cSource.Prefit)
            mCutDown.CopyFromExisting(cSource.CutDown)
        End If

    End Sub

#End Region

End Class

#End Region
