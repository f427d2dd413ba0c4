#Region " LookWindowsetBuildError Names"

'CH1169 Add unit information to error message

#End Region

''' <summary>
''' Each error carries a message format and the number of inputs it expects. Ids below
''' MinCustomId (1000) are reserved for the standard items; custom items must use 1000 or more.
''' </summary>
Public Class LookWindowsetBuildError
    Inherits WeltaRia.AEnumeration

#Region "Standard items"

#Region "Constants"

    ''' <summary>
    ''' Min id for custom items so they don't overwrite any standard items.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MinCustomId As Integer = 1000

    ''' <summary>
    ''' Generic input name that can be used by the caller to designate an optional input whose value was not specified.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const NotSpecifiedInput As String = "<Not Specified>"

#End Region

#Region "Standard items"

    ''' <summary>
    ''' Standard ids must stay below MinCustomId or the constructor throws. ShapeNotSupported
    ''' expects one input, which fills {0}.
    ''' </summary>
    Public Shared ReadOnly ShapeNotSupported As New LookWindowsetBuildError(1, Nothing, "Looks do not support windowsets with the {0} shape.", 1, True)
    Public Shared ReadOnly HalfRoundTopRatio As New LookWindowsetBuildError(2, Nothing, "Looks with the extended half round shape must have a Specify Top ratio assigned.", 0, True)
    Public Shared ReadOnly HalfRoundAboveSpringlineLookLayout As New LookWindowsetBuildError(3, Nothing, "Extended half round shape look must have more than 1 row and the top row must have exactly 1 unit.", 0, True)

#End Region

#End Region

#Region "Properties"

    Private ReadOnly mErrorFormat As String
    ''' <summary>
    ''' Error message format with optional caller provided inputs used to create the error.  Must match 'RequiredErrorInputCount' to keep from indexing errors in 'ErrorFormat.Format()'.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorFormat() As String
        Get
            Return mErrorFormat
        End Get
    End Property

    Private ReadOnly mRequiredErrorInputCount As Integer
    ''' <summary>
    ''' Number of inputs required to fully fill out the error message specified by 'ErrorFormat'.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property RequiredErrorInputCount() As Integer
        Get
            Return mRequiredErrorInputCount
        End Get
    End Property

#End Region

#Region "Creators"

    ''' <summary>
    ''' Name the standard items after their fields.
    ''' </summary>
    ''' <remarks></remarks>
    Shared Sub New()
        ' VB runs the shared field initializers before this body, so the standard items
        ' already exist when their names are set here. That is why they can pass Nothing as
        ' the name.
        WeltaRia.AEnumeration.SetNamesToMatchFieldNames(Of LookWindowsetBuildError)()
    End Sub

    ''' <summary>
    ''' Initialize a new custom look window set build error.
    ''' </summary>
    ''' <param name="id">New unique id.</param>
    ''' <param name="name">New unique name.  If null, name will be set to label.</param>
    ''' <param name="errorFormat">String format containing tokens (ex: {0}) used as input place holders for the error message. The tokens must match 'inputCount' to avoid indexing issues.</param>
    ''' <param name="inputCount">Number of place holders that need to be filled.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal id As Integer, _
                   ByVal name As String, _
                   ByVal errorFormat As String, _
                   ByVal inputCount As Integer)
        ' Only custom items are created through this constructor, so the id must be at least
        ' 1000 or it throws.
        Me.New(id, name, errorFormat, inputCount, False)
    End Sub

    ''' <summary>
    ''' Create a standard or custom look window set build error.
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="name"></param>
    ''' <param name="errorFormat"></param>
    ''' <param name="inputCount"></param>
    ''' <param name="standard"></param>
    ''' <remarks></remarks>
    Private Sub New(ByVal id As Integer, _
                    ByVal name As String, _
                    ByVal errorFormat As String, _
                    ByVal inputCount As Integer, _
                    ByVal standard As Boolean)
        MyBase.New(id, name)

        ' Standard
        If standard Then
            ' The two id ranges never overlap, so a custom item cannot take a standard item's
            ' id.
            If id >= MinCustomId Then Throw New Exception("Standard Id is not valid.")

            ' Custom
        Else
            If id < MinCustomId Then Throw New Exception("Minimum ID is " & MinCustomId.ToString & ". ID's less than this are reserved for standard.")
        End If

        ' Set properties
        Me.mErrorFormat = errorFormat
        Me.mRequiredErrorInputCount = inputCount

    End Sub

#End Region

#Region "Build Message"

    ''' <summary>
    ''' Create an error message based on this enumerated item.
    ''' </summary>
    ''' <param name="args">Optional parameters that will be used to fill in the 'ErrorFormat' that was passed in with this enum item created.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ErrorMessage(ByVal ParamArray args() As String) As String

        ' Validate enough input values are specified
        If args.Length < RequiredErrorInputCount Then
            ' Copies the caller's args so padding leaves the original array untouched.
            Dim newargs As List(Of String) = New List(Of String)(args)

            ' Fill in any input values that were not specified
            For index As Integer = newargs.Count To RequiredErrorInputCount
                newargs.Add(NotSpecifiedInput)
            Next

            args = newargs.ToArray()
        End If

        ' Create error message using caller provided parameter values
        Return String.Format(ErrorFormat, args)

    End Function

#End Region

End Class
