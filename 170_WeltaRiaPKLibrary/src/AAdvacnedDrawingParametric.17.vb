Imports System.ComponentModel
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP

#Region "Delegates"


    ''' <summary>
    ''' Each delegate type names the args class its event carries. These classes are defined below.
    ''' </summary>
    Public Delegate Sub ResettingPropertyBindingsEventHandler(ByVal sender As Object, ByVal e As ResettingSyncEventArgs)


    Public Delegate Sub SyncToWindowRequestedEventHandler(ByVal sender As Object, ByVal e As SyncToWindowRequestedEventArgs)

    Public Delegate Sub RecalculatedEventHandler(ByVal sender As Object, ByVal e As RecalculatedEventArgs)

    Public Delegate Sub DimensionChangedEventHandler(ByVal sender As Object, ByVal e As DimensionChangedEventArgs)

    Public Delegate Sub ValidationErrorOccuredEventHandler(ByVal sender As Object, ByVal e As ValidationErrorOccuredEventArgs)


    ''' <summary>
    ''' The SyncingTo and SyncingFrom delegates share the same args types. Only the event tells
    ''' which direction the sync runs.
    ''' </summary>
    Public Delegate Sub SyncingToAssignedDimensionEventHandler(ByVal sender As Object, ByVal e As DimensionSyncEventArgs)
    Public Delegate Sub SyncingToAssignedQuestionEventHandler(ByVal sender As Object, ByVal e As QuestionSyncEventArgs)
    Public Delegate Sub SyncingToAssignedOtherEventHandler(ByVal sender As Object, ByVal e As OtherSyncEventArgs)

    ''' <summary>
    ''' Determining handlers answer through SyncRequired on the args. It starts False, so if no
    ''' handler sets it, no sync is requested.
    ''' </summary>
    Public Delegate Sub DeterminingSyncingRequiredForDimensionEventHandler(ByVal sender As Object, ByVal e As DeterminingDimensionSyncRequiredEventArgs)
    Public Delegate Sub DeterminingSyncingRequiredForQuestionEventHandler(ByVal sender As Object, ByVal e As DeterminingQuestionSyncRequiredEventArgs)
    Public Delegate Sub DeterminingSyncingRequiredForOtherEventHandler(ByVal sender As Object, ByVal e As DeterminingOtherSyncRequiredEventArgs)

    Public Delegate Sub SyncingFromAssignedDimensionEventHandler(ByVal sender As Object, ByVal e As DimensionSyncEventArgs)
    Public Delegate Sub SyncingFromAssignedQuestionEventHandler(ByVal sender As Object, ByVal e As QuestionSyncEventArgs)
    Public Delegate Sub SyncingFromAssignedOtherEventHandler(ByVal sender As Object, ByVal e As OtherSyncEventArgs)

    Public Delegate Sub DefaultPropertyRequestedEventHandler(ByVal sender As Object, ByVal e As DefaultPropertyRequestedEventArgs)

    Public Delegate Sub AssignedWindowChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AssignedWindowsetChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AssignedMullChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AssignedWindowGroupChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Delegate Sub SubParametricAddedEventHandler(ByVal sender As Object, ByVal e As SubParametricAddedEventArgs)
    ''' <summary>
    ''' Removal uses SubParametricAddedEventArgs, the same args type as addition.
    ''' </summary>
    Public Delegate Sub SubParametricRemovedEventHandler(ByVal sender As Object, ByVal e As SubParametricAddedEventArgs)

#End Region

#Region "EventArgs"

    ''' <summary>
    ''' A class to contain the information that accompanies a default property requested.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class DefaultPropertyRequestedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Contains the details of a request for default properties when the values of dimensions or all
        ''' extended properties aren't required.
        ''' </summary>
        ''' <param name="Requestor"></param>
        ''' <param name="RequestedDimensions"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Requestor As AAdvacnedDrawingParametric, ByVal RequestedDimensions As ExtendedMeasurementTypes())

            ' RequestedProperties is set to an empty array here, so it is never Nothing from this
            ' constructor. RequestedDimensions is kept exactly as passed and may be Nothing.
            m_Requestor = Requestor
            m_lRequestedDimensions = RequestedDimensions
            m_lRequestedProperties = New String() {}

        End Sub

        ''' <summary>
        ''' Contains detail of the request for the default properties when the values of the passed dimensions or 
        ''' extended properties are required.
        ''' </summary>
        ''' <param name="Requestor"></param>
        ''' <param name="RequestedDimensions"></param>
        ''' <param name="RequestedProperties"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Requestor As AAdvacnedDrawingParametric, ByVal RequestedDimensions As ExtendedMeasurementTypes(), ByVal RequestedProperties As String())

            ' Both arrays are stored as given, not copied, and either may be Nothing. Later
            ' changes the caller makes to an array show through here.
            m_Requestor = Requestor
            m_lRequestedDimensions = RequestedDimensions
            m_lRequestedProperties = RequestedProperties

        End Sub

        ''' <summary>
        ''' Gets the ADP requestion this handler to fill in some of its properties.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' <para>
        ''' The requesting ADP should NEVER Directly be altered unless explicitly stated. This is useful only to
        ''' determine what type of ADP is being requesting a property by Default so that they all may act appropriately.
        ''' </para>
        ''' </remarks>
        Public ReadOnly Property RequestingParametric() As AAdvacnedDrawingParametric
            Get
                Return m_Requestor
            End Get
        End Property

        ''' <summary>
        ''' Gets the list window dimension types this handler should consider filling in some default values for.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' <para>
        ''' The Requesting ADP is hidden from view from within this method, therefore a lack of dimension types 
        ''' passed in to this Requested Dimensions property does not mean that the ADP does not have that dimension
        ''' only that it was not of a concern to the <see cref="RequestingParametric"/>
        ''' </para>
        ''' </remarks>
        Public ReadOnly Property RequestedDimensions() As ExtendedMeasurementTypes()
            Get
                Return m_lRequestedDimensions
            End Get
        End Property

        ''' <summary>
        ''' Gets the list window extended property names this handler should consider filling in default values for.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' <para>
        ''' The Requesting ADP is hidden from view from within this method, therefore a lack of properties 
        ''' passed in to this Requested Properties property does not mean that the ADP does not have that property
        ''' only that it was not of a concern to the <see cref="RequestingParametric"/>
        ''' </para>
        ''' </remarks>
        Public ReadOnly Property RequestedProperties() As String()
            Get
                Return m_lRequestedProperties
            End Get
        End Property



    End Class

    ''' <summary>
    ''' A class to contain the information relative to the SyncToWindowRequestedEvent args.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SyncToWindowRequestedEventArgs
        Inherits EventArgs

#Region "Constructors"

        ''' <summary>
        ''' Creates a new SyncToWindowRequestEvent Args object with the given RequestReason and Recalculated ReasonDetails.
        ''' </summary>
        ''' <param name="NewRequestReason"></param>
        ''' <param name="NewRecalculatedReasonDetails"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal NewRequestReason As SyncToWindowRequestReasons, ByVal NewRecalculatedReasonDetails As RecalculatedRequestReasonDetails)

            ' The setters are Protected, so outside code only reads these values as set here or by
            ' a subclass.
            RequestReason = NewRequestReason
            RecalculatedReasonDetails = NewRecalculatedReasonDetails

        End Sub

#End Region

#Region "Properties"

        Private oRequestReason As SyncToWindowRequestReasons = SyncToWindowRequestReasons.NotSpecified
        ''' <summary>
        ''' Specifies the reason for the window syncing request.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RequestReason() As SyncToWindowRequestReasons
            Get
                Return oRequestReason
            End Get
            Protected Set(ByVal value As SyncToWindowRequestReasons)
                ' The comparison only skips a redundant assignment, and nothing is raised either
                ' way. The same pattern recurs in the setters below.
                If oRequestReason <> value Then
                    oRequestReason = value
                End If
            End Set
        End Property

        Private oRecalculatedReasonDetails As New RecalculatedRequestReasonDetails
        ''' <summary>
        ''' Gets or sets the <see cref="RecalculatedRequestReasonDetails">RecalculatedRequestReasonDetials</see> if the <see cref="RequestReason"/>
        ''' is set to <see cref="SyncToWindowRequestReasons.Recalculated"/>. Otherwise, it will remain uninitialized.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RecalculatedReasonDetails() As RecalculatedRequestReasonDetails
            Get
                ' A structure is returned by value, so changing fields on the result does not
                ' alter these args.
                Return oRecalculatedReasonDetails
            End Get
            Protected Set(ByVal value As RecalculatedRequestReasonDetails)
                oRecalculatedReasonDetails = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A class to contain the information relative to a Recalculated Event Args.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecalculatedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Creates a New Recalculated Event Args Object with the given recalculation values.
        ''' </summary>
        ''' <param name="NewRecalculationSource"></param>
        ''' <param name="NewLastRecalculationSource"></param>
        ''' <param name="NewRecalculationDirection"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal NewRecalculationSource As AAdvacnedDrawingParametric, ByVal NewLastRecalculationSource As AAdvacnedDrawingParametric, ByVal NewRecalculationDirection As RecalculationDirections)

            ' These are set through Protected setters. Handlers can read the three values but
            ' cannot replace them.
            RecalculationSource = NewRecalculationSource
            LastRecalculationSource = NewLastRecalculationSource
            RecalculationDirection = NewRecalculationDirection

        End Sub

        Private oRecalculationSource As AAdvacnedDrawingParametric = Nothing
        ''' <summary>
        ''' Gets or sets the ADP that Originally started the recalculation process.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RecalculationSource() As AAdvacnedDrawingParametric
            Get
                Return oRecalculationSource
            End Get
            Protected Set(ByVal value As AAdvacnedDrawingParametric)
                ' IsNot compares references, so only a different instance counts as a change.
                If oRecalculationSource IsNot value Then
                    oRecalculationSource = value
                End If
            End Set
        End Property

        Private oLastRecalculationSource As AAdvacnedDrawingParametric = Nothing
        ''' <summary>
        ''' Gets or sets the ADP that raised the <see cref="RecalculationSource">RecalculationSource's</see> recalculate event last.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LastRecalculationSource() As AAdvacnedDrawingParametric
            Get
                Return oLastRecalculationSource
            End Get
            Protected Set(ByVal value As AAdvacnedDrawingParametric)
                If oLastRecalculationSource IsNot value Then
                    oLastRecalculationSource = value
                End If
            End Set
        End Property

        Private oRecalculationDirection As RecalculationDirections = RecalculationDirections.Unknown
        ''' <summary>
        ''' Gets or sets the direction the <see cref="RecalculationSource"/> was recalculated in.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RecalculationDirection() As RecalculationDirections
            Get
                Return oRecalculationDirection
            End Get
            Protected Set(ByVal value As RecalculationDirections)
                If oRecalculationDirection <> value Then
                    oRecalculationDirection = value
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A Class to contain the information for a <see cref="ValidationErrorOccured">ValidationErrorOccured</see> Event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ValidationErrorOccuredEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Creates a ValidationErrorOccuredEvent Args with NewErrorMessage as the text.
        ''' </summary>
        ''' <param name="NewErrorMessage">The error message for the error that occured.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal NewErrorMessage As String)

            ' VB string comparison treats Nothing as equal to an empty string. Passing Nothing
            ' therefore leaves ErrorMessage as String.Empty rather than Nothing.
            ErrorMessage = NewErrorMessage

        End Sub

        Private sErrorMessage As String = String.Empty
        ''' <summary>
        ''' Gets or sets the error message for this called <see cref="ValidationErrorOccured">ValidationErrorOccured</see> Event.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ErrorMessage() As String
            Get
                Return sErrorMessage
            End Get
            Protected Set(ByVal value As String)
                If sErrorMessage <> value Then
                    sErrorMessage = value
                End If
            End Set
        End Property

    End Class

#Region "Synchronization EventArgs"

    ''' <summary>
    ''' The base <see cref="EventArgs">EventArgs</see> for all synchronization events.
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class SyncEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Creates a new SyncEventArgs.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Any handler can set this. It starts False, and a later handler may set it back.
        ''' </summary>
        Private bHandled As Boolean = False
        ''' <summary>
        ''' Whether or not this event has already been handled.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Handled() As Boolean
            Get
                Return bHandled
            End Get
            Set(ByVal value As Boolean)
                If bHandled <> value Then
                    bHandled = value
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The classs containing the information for a <see cref="ResettingPropertyBindings">ResettingPropertyBindings</see> event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ResettingSyncEventArgs
        Inherits SyncEventArgs

#Region "Constructors"

        ''' <summary>
        ''' Creates the Resetting Sync Event Args object.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub

#End Region

    End Class

#Region "Syncing Requests to a Window"

#Region "Dimensions"

    ''' <summary>
    ''' Used by both the SyncingTo and SyncingFrom dimension events. It carries the property name
    ''' and its target Dimension.
    ''' </summary>
    Public Class DimensionSyncEventArgs
        Inherits SyncEventArgs

#Region "Constructors"

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetDimension As Dimension)

            ' No argument is checked. A Nothing name reads back as String.Empty, while a Nothing
            ' target stays Nothing.
            PropertyName = NewPropertyName
            TargetDimension = NewTargetDimension

        End Sub

#End Region

#Region "Properties"

        Private sPropertyName As String = String.Empty
        ''' <summary>
        ''' Gets or sets the property name indicating which property from this parametric is being synchronized to the window.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PropertyName() As String
            Get
                Return sPropertyName
            End Get
            Protected Set(ByVal value As String)
                If sPropertyName <> value Then
                    sPropertyName = value
                End If
            End Set
        End Property

        Private oTargetDimension As Dimension = Nothing
        ''' <summary>
        ''' Gets or sets the dimension that is going to hold the value of the <see cref="PropertyName">PropertyName</see> property from this parametric.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TargetDimension() As Dimension
            Get
                Return oTargetDimension
            End Get
            Protected Set(ByVal value As Dimension)
                If oTargetDimension IsNot value Then
                    oTargetDimension = value
                End If
            End Set
        End Property

#End Region

    End Class

#End Region

#Region "Questions"

    ''' <summary>
    ''' The question counterpart of DimensionSyncEventArgs, with a Question as the target.
    ''' </summary>
    Public Class QuestionSyncEventArgs
        Inherits SyncEventArgs

#Region "Constructors"

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetQuestion As Question)

            PropertyName = NewPropertyName
            TargetQuestion = NewTargetQuestion

        End Sub

#End Region

#Region "Properties"

        Private sPropertyName As String = String.Empty
        ''' <summary>
        ''' Gets or sets the property name indicating which property from this parametric is being synchronized to the window.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PropertyName() As String
            Get
                Return sPropertyName
            End Get
            Protected Set(ByVal value As String)
                If sPropertyName <> value Then
                    sPropertyName = value
                End If
            End Set
        End Property

        Private oTargetQuestion As Question = Nothing
        ''' <summary>
        ''' Gets or sets the question that is going to hold the value of the <see cref="PropertyName">PropertyName</see> property from this parametric.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TargetQuestion() As Question
            Get
                Return oTargetQuestion
            End Get
            Protected Set(ByVal value As Question)
                If oTargetQuestion IsNot value Then
                    oTargetQuestion = value
                End If
            End Set
        End Property


#End Region

    End Class

#End Region

#Region "Other Items"

    ''' <summary>
    ''' For targets that are neither a Dimension nor a Question. The target is typed Object, so
    ''' handlers must cast it.
    ''' </summary>
    Public Class OtherSyncEventArgs
        Inherits SyncEventArgs

#Region "Constructors"

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetObject As Object)

            PropertyName = NewPropertyName
            TargetObject = NewTargetObject

        End Sub

#End Region

#Region "Properties"

        Private sPropertyName As String = String.Empty
        ''' <summary>
        ''' Gets or sets the property name indicating which property from this parametric is being synchronized to the window.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PropertyName() As String
            Get
                Return sPropertyName
            End Get
            Protected Set(ByVal value As String)
                If sPropertyName <> value Then
                    sPropertyName = value
                End If
            End Set
        End Property

        Private oTargetObject As Object = Nothing
        ''' <summary>
        ''' Gets or sets the Object that is going to hold the value of the <see cref="PropertyName">PropertyName</see> property from this parametric.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TargetObject() As Object
            Get
                Return oTargetObject
            End Get
            Protected Set(ByVal value As Object)
                If oTargetObject IsNot value Then
                    oTargetObject = value
                End If
            End Set
        End Property


#End Region

    End Class

#End Region

#End Region

#Region "Syncing From a Parametric to a Window"

    ''' <summary>
    ''' Adds SyncRequired to the dimension sync args and also inherits Handled, so one handler can
    ''' answer and mark the event at once.
    ''' </summary>
    Public Class DeterminingDimensionSyncRequiredEventArgs
        Inherits DimensionSyncEventArgs

#Region "Constructors"

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetDimension As Dimension)

            MyBase.New(NewPropertyName, NewTargetDimension)

        End Sub

#End Region

#Region "Properties"

        Private bSyncRequired As Boolean = False
        ''' <summary>
        ''' Gets or sets whether a sync is required from the <see cref="TargetDimension"/>, <see cref="PropertyName"/>
        ''' to the <see cref="AssignedWindow"/>.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SyncRequired() As Boolean
            Get
                Return bSyncRequired
            End Get
            Set(ByVal value As Boolean)
                If bSyncRequired <> value Then
                    bSyncRequired = value
                End If
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Same shape as the dimension version, but with a Question as the target.
    ''' </summary>
    Public Class DeterminingQuestionSyncRequiredEventArgs
        Inherits QuestionSyncEventArgs

#Region "Constructors"

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetQuestion As Question)

            MyBase.New(NewPropertyName, NewTargetQuestion)

        End Sub

#End Region

#Region "Properties"

        Private bSyncRequired As Boolean = False
        ''' <summary>
        ''' Gets or sets whether a sync is required from the <see cref="TargetQuestion"/>, <see cref="PropertyName"/>
        ''' to the <see cref="AssignedWindow"/>.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SyncRequired() As Boolean
            Get
                Return bSyncRequired
            End Get
            Set(ByVal value As Boolean)
                If bSyncRequired <> value Then
                    bSyncRequired = value
                End If
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Same shape as the dimension version, but with an Object as the target.
    ''' </summary>
    Public Class DeterminingOtherSyncRequiredEventArgs
        Inherits OtherSyncEventArgs

#Region "Constructors"

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetObject As Object)

            MyBase.New(NewPropertyName, NewTargetObject)

        End Sub

#End Region

#Region "Properties"

        Private bSyncRequired As Boolean = False
        ''' <summary>
        ''' Gets or sets whether a sync is required from the <see cref="TargetObject"/>, <see cref="PropertyName"/>
        ''' to the <see cref="AssignedWindow"/>.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SyncRequired() As Boolean
            Get
                Return bSyncRequired
            End Get
            Set(ByVal value As Boolean)
                If bSyncRequired <> value Then
                    bSyncRequired = value
                End If
            End Set
        End Property

#End Region

    End Class

#End Region

#End Region

#End Region

#Region "Strucutres"

    ''' <summary>
    ''' A strucutre to contain the reason why a recalculation has occurred and the source of the recalculation.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure RecalculatedRequestReasonDetails

        ''' <summary>
        '''
        ''' </summary>
        ''' <param name="NewRecalculationSource"></param>
        ''' <param name="NewLastRecalculationSource"></param>
        ''' <param name="NewRecalculationDirection"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal NewRecalculationSource As AAdvacnedDrawingParametric, ByVal NewLastRecalculationSource As AAdvacnedDrawingParametric, ByVal NewRecalculationDirection As RecalculationDirections)

            ' This is a value type. Assigning it copies all three fields, and the default instance
            ' has both sources set to Nothing.
            RecalculationSource = NewRecalculationSource
            LastRecalculationSource = NewLastRecalculationSource
            RecalculationDirection = NewRecalculationDirection

        End Sub

        Public RecalculationSource As AAdvacnedDrawingParametric
        Public LastRecalculationSource As AAdvacnedDrawingParametric
        Public RecalculationDirection As RecalculationDirections

    End Structure

    Public Structure LoadedSerializationDetails

        Public ReturnErrors As String
        Public AssignedWindowID As System.Guid

    End Structure

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' The reasons a synchronization to window may be requested.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SyncToWindowRequestReasons

        ''' <summary>
        ''' No Special reason was given for the window syncing request.
        ''' </summary>
        ''' <remarks></remarks>
        NotSpecified

        ''' <summary>
        ''' The request for syncing to the window came because this object was recalculated.
        ''' </summary>
        ''' <remarks></remarks>
        Recalculated

    End Enum


#End Region

End Class
