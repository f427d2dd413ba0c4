Imports WeltaRia.ClassLibrary
Imports System.Text.RegularExpressions

''' <summary>
''' A value type: copies hold their own strings and parsed numbers. String getters turn Nothing
''' into String.Empty, so a default instance reads as all-empty strings with zero dimensions.
''' </summary>
Public Structure GarageDoorImageAdornerInfo

    Implements IEquatable(Of GarageDoorImageAdornerInfo)

    Private _name As String
    Private _imagePath As String
    Private _size As String, _width As Double, _height As Double
    Private _offsetAnswer As String, _xOffset As Double, _yOffset As Double
    Private _locations As String, _positions As List(Of GarageDoorImageAdorner.Position)

    Public Property Name As String
        Get
            If _name Is Nothing Then
                _name = String.Empty
            End If
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property ImagePath As String
        Get
            If _imagePath Is Nothing Then
                _imagePath = String.Empty
            End If
            Return _imagePath
        End Get
        Set(value As String)
            _imagePath = value
        End Set
    End Property

    Public Property SizeAnswer As String
        Get
            If _size Is Nothing Then
                _size = String.Empty
            End If
            Return _size
        End Get
        Set(value As String)
            ' Width and height are reset to 0 before parsing, so an answer that does not parse
            ' leaves 0 rather than the previous values. An unchanged answer is not parsed
            ' again.
            If _size <> value Then
                _size = value
                _width = 0.0
                _height = 0.0
                ParseSize(If(_size, String.Empty), _width, _height)
            End If
        End Set
    End Property

    Public ReadOnly Property Width As Double
        Get
            Return _width
        End Get
    End Property

    Public ReadOnly Property Height As Double
        Get
            Return _height
        End Get
    End Property

    Public Property OffsetAnswer As String
        Get
            If _offsetAnswer Is Nothing Then
                _offsetAnswer = String.Empty
            End If
            Return _offsetAnswer
        End Get
        Set(value As String)
            ' Same reset-then-parse rule as SizeAnswer. An unparseable offset gives 0, 0.
            If _offsetAnswer <> value Then
                _offsetAnswer = value
                _xOffset = 0
                _yOffset = 0
                ParseOffset(If(_offsetAnswer, String.Empty), _xOffset, _yOffset)
            End If
        End Set
    End Property
    Public ReadOnly Property XOffset As Double
        Get
            Return _xOffset
        End Get
    End Property
    Public ReadOnly Property YOffset As Double
        Get
            Return _yOffset
        End Get
    End Property

    Public Property LocationsAnswer As String
        Get
            If _locations Is Nothing Then
                _locations = String.Empty
            End If
            Return _locations
        End Get
        Set(value As String)
            If _locations <> value Then
                _locations = value
                ' Clearing the cache makes Positions re-parse the new answer on its next read.
                _positions = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when LocationsAnswer is blank. The parsed list is cached in this struct
    ''' value only, so a copy taken before the first read parses again.
    ''' </summary>
    Public ReadOnly Property Positions As IReadOnlyList(Of GarageDoorImageAdorner.Position)
        Get
            ' Positions are expensive to parse, so make sure it's only when needed.
            If _positions Is Nothing AndAlso Not String.IsNullOrWhiteSpace(_locations) Then
                _positions = New List(Of GarageDoorImageAdorner.Position)(GarageDoorImageAdorner.Position.ParseList(_locations))
            End If
            Return _positions
        End Get
    End Property

    ''' <summary>
    ''' Returns true if all the required properties are filled in.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' Name, ImagePath and Size answer are all returned by the TechData and are required.
            If String.IsNullOrWhiteSpace(Name) OrElse String.IsNullOrWhiteSpace(ImagePath) OrElse String.IsNullOrWhiteSpace(SizeAnswer) OrElse String.IsNullOrWhiteSpace(LocationsAnswer) _
                OrElse Positions.Count <= 0 Then
                Return False
            End If

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns true if all properties are the defaults... useful if we just need a default Info object.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            ' Only the five answers are compared, since Width, Height, offsets and positions
            ' are all derived from them.
            Return Me.Equals(New GarageDoorImageAdornerInfo)
        End Get
    End Property

    ''' <summary>
    ''' Returns the locations in this Info object that match the given panel Adp component.
    ''' </summary>
    ''' <param name="panelAdp">The GarageDoorPanel component to match for.</param>
    ''' <remarks>This function is basically only useful for the Adorner as it looks for a specific panel.</remarks>
    Public Function GetLocationsForPanel(ByVal panelAdp As GarageDoorPanelParametric) As List(Of GarageDoorImageAdorner.Position)
        ' Positions is Nothing when LocationsAnswer is blank, and the query then throws. Call
        ' this only on an instance that passes IsValid.
        Return (From p In Positions
                Where p.PanelNumber = panelAdp.PanelNumber AndAlso p.SectionNumber = panelAdp.SectionNumber).ToList
    End Function


    ''' <summary>
    ''' Given a single <paramref name="answer"/>, formatted "10'5 1/2" X 14'1 1/2"",
    ''' fills in the <paramref name="width"/> and <paramref name="height"/> with its value.
    ''' </summary>
    ''' <param name="answer">The complex answer for "Size", "Test Setup Offset", etc.</param>
    ''' <param name="width">The first number, the width X height.</param>
    ''' <param name="height">The second number, the width x height.</param>
    Public Shared Sub ParseSize(answer As String, ByRef width As Double, ByRef height As Double)
        ' Group 1 is greedy, so the split falls at the last X or x. "120 X 96" gives width
        ' 120, height 96. Double.TryParse uses the current culture, and a part that is not a
        ' plain number leaves its value unchanged.
        Dim match = Regex.Match(answer, "^\s*(.*)\s*[Xx]\s*(.*)\s*$")
        If match.Success Then
            Dim tempWidth As Double
            If Double.TryParse(match.Groups(1).Value, tempWidth) Then
                width = tempWidth
            End If
            If Double.TryParse(match.Groups(2).Value, tempWidth) Then
                height = tempWidth
            End If
        End If
    End Sub

    ''' <summary>
    ''' Given a single <paramref name="answer"/>, formatted "(10' 1/2, 14')",
    ''' fills in the <paramref name="x"/> and <paramref name="y"/> with its corresponding values.
    ''' </summary>
    ''' <param name="answer">The complex answer, which may have parantheses at the front and back, but must have a comma between
    ''' the x and y values and may optionally have spaces anywhere.</param>
    ''' <param name="x">The first number, the x value in the answer.</param>
    ''' <param name="y">The second number, the y value in the answer.</param>
    Public Shared Sub ParseOffset(answer As String, ByRef x As Double, ByRef y As Double)
        ' The optional parentheses are dropped. The greedy first group splits at the last
        ' comma, and the lazy second group leaves out the closing ")". "(12.5, 3)" gives x
        ' 12.5, y 3.
        Dim match = Regex.Match(answer, "^\s*\(?\s*(.*)\s*,\s*(.*?)\)?\s*$")
        If match.Success Then
            Dim tempX As Double
            If Double.TryParse(match.Groups(1).Value, tempX) Then
                x = tempX
            End If
            If Double.TryParse(match.Groups(2).Value, tempX) Then
                y = tempX
            End If
        End If
    End Sub

    Public Overloads Function Equals(other As GarageDoorImageAdornerInfo) As Boolean Implements IEquatable(Of GarageDoorImageAdornerInfo).Equals
        ' The comparison is case-insensitive, so answers differing only in letter case are
        ' equal.
        Return (Name.Equals(other.Name, StringComparison.InvariantCultureIgnoreCase) _
            AndAlso ImagePath.Equals(other.ImagePath, StringComparison.InvariantCultureIgnoreCase) _
            AndAlso SizeAnswer.Equals(other.SizeAnswer, StringComparison.InvariantCultureIgnoreCase) _
            AndAlso OffsetAnswer.Equals(other.OffsetAnswer, StringComparison.InvariantCultureIgnoreCase) _
            AndAlso LocationsAnswer.Equals(other.LocationsAnswer, StringComparison.InvariantCultureIgnoreCase))
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' A boxed instance of another type is never equal, even if it has matching fields.
        If obj.GetType <> Me.GetType Then Return False
        Return Equals(CType(obj, GarageDoorImageAdornerInfo))
    End Function

    Public Shared Operator =(lhs As GarageDoorImageAdornerInfo, rhs As GarageDoorImageAdornerInfo) As Boolean
        Return lhs.Equals(rhs)
    End Operator

    Public Shared Operator <>(lhs As GarageDoorImageAdornerInfo, rhs As GarageDoorImageAdornerInfo) As Boolean
        Return Not lhs.Equals(rhs)
    End Operator

    Public Overrides Function GetHashCode() As Integer
        ' Lower-casing keeps the hash consistent with the case-insensitive Equals. The "|"
        ' separator stops ("ab", "") and ("a", "b") from joining to the same string.
        Return String.Join("|", Name.ToLowerInvariant, ImagePath.ToLowerInvariant, SizeAnswer.ToLowerInvariant,
            OffsetAnswer.ToLowerInvariant, LocationsAnswer.ToLowerInvariant).GetHashCode
    End Function

End Structure
