''' <summary>
''' Holds four side offsets (left, right, top and bottom) as doubles and raises PropertyChanged when
''' one changes through its property. Instances come from the constructors, from comma-separated
''' text via Parse, or from XML via LoadSerialization, and are combined with the + and - operators,
''' negated, or cloned. ToString and Parse use the same left, right, top, bottom order, and
''' GetSerialization and LoadSerialization use the same element layout, so each pair round-trips.
''' Property setters pass values through FixAproximationError, but the four-argument constructor and
''' LoadSerialization write the backing fields directly, so those values skip that step and raise no
''' event. The = operator compares the four values exactly, while EqualWithinTolerance compares them
''' approximately.
''' </summary>
Public Class OffsetSettings
    Implements ComponentModel.INotifyPropertyChanged

    Sub New()

    End Sub

    Sub New( _
        ByVal NewLeftSideOffset As Double, _
        ByVal NewRightSideOffset As Double, _
        ByVal NewTopOffset As Double, _
        ByVal NewBottomOffset As Double)

        ' Assigns the fields rather than the properties, so the values are stored as given and no
        ' PropertyChanged is raised.
        dLeftSideOffset = NewLeftSideOffset
        dRightSideOffset = NewRightSideOffset
        dTopOffset = NewTopOffset
        dBottomOffset = NewBottomOffset

    End Sub

    Private dLeftSideOffset As Double
    Property LeftSideOffset() As Double
        Get
            Return dLeftSideOffset
        End Get
        Set(ByVal Value As Double)
            ' Each of the four setters stores the value after FixAproximationError and then
            ' notifies listeners under the property's own name.
            dLeftSideOffset = SharedLibrary.MathHelpers.FixAproximationError(Value)
            OnPropertyChanged("LeftSideOffset")
        End Set
    End Property

    Private dRightSideOffset As Double
    Property RightSideOffset() As Double
        Get
            Return dRightSideOffset
        End Get
        Set(ByVal Value As Double)
            dRightSideOffset = SharedLibrary.MathHelpers.FixAproximationError(Value)
            OnPropertyChanged("RightSideOffset")
        End Set
    End Property

    Private dTopOffset As Double
    Property TopOffset() As Double
        Get
            Return dTopOffset
        End Get
        Set(ByVal Value As Double)
            dTopOffset = SharedLibrary.MathHelpers.FixAproximationError(Value)
            OnPropertyChanged("TopOffset")
        End Set
    End Property

    Private dBottomOffset As Double
    Property BottomOffset() As Double
        Get
            Return dBottomOffset
        End Get
        Set(ByVal Value As Double)
            dBottomOffset = SharedLibrary.MathHelpers.FixAproximationError(Value)
            OnPropertyChanged("BottomOffset")
        End Set
    End Property

    ''' <summary>
    ''' Total vertical offset, for example top 2 and bottom 3 give 5.
    ''' </summary>
    Public ReadOnly Property HeightOffset() As Double
        Get
            Return dTopOffset + dBottomOffset
        End Get
    End Property

    Public ReadOnly Property WidthOffset() As Double
        Get
            Return dRightSideOffset + dLeftSideOffset
        End Get
    End Property

    ''' <summary>
    ''' Builds a new instance on each call, so a caller can change the result without affecting any
    ''' other caller.
    ''' </summary>
    Public Shared ReadOnly Property EmptyOffsetSettings() As OffsetSettings
        Get
            Return New OffsetSettings(0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Expects exactly four comma-separated numbers in left, right, top, bottom order, read with
    ''' the invariant culture, such as "1.5,2,0,3" giving left 1.5, right 2, top 0 and bottom 3.
    ''' </summary>
    Shared Function Parse(ByVal SourceString As String) As OffsetSettings

        ' Empty entries are dropped, so "1,,2,3,4" still yields four parts, while "1,2,3" yields
        ' three.
        Dim sParts() As String = SourceString.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

        ' Any count other than four returns Nothing instead of throwing, but a part that is not a
        ' valid number makes Double.Parse throw.
        If sParts.Length = 4 Then

            Dim g As New OffsetSettings

            For j As Integer = 0 To sParts.GetUpperBound(0)

                Select Case j

                    Case 0

                        ' Values go through the property setters, so each parsed number is passed
                        ' through FixAproximationError.
                        g.LeftSideOffset = Double.Parse(sParts(j), Globalization.CultureInfo.InvariantCulture)

                    Case 1

                        g.RightSideOffset = Double.Parse(sParts(j), Globalization.CultureInfo.InvariantCulture)

                    Case 2

                        g.TopOffset = Double.Parse(sParts(j), Globalization.CultureInfo.InvariantCulture)

                    Case 3

                        g.BottomOffset = Double.Parse(sParts(j), Globalization.CultureInfo.InvariantCulture)

                End Select

            Next

            Return g

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Head locations map to the top offset and sill locations to the bottom offset. Any location
    ''' not listed throws instead of returning a default.
    ''' </summary>
    Public Function GetByLocation(ByVal location As ComponentLocations) As Double
        Select Case location
            Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                Return TopOffset
            Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                Return BottomOffset
            Case ComponentLocations.LeftSide
                Return LeftSideOffset
            Case ComponentLocations.RightSide
                Return RightSideOffset
            Case ComponentLocations.NotSpecified
                Throw New Exception("Unable to get offset for the NotSpecified location.")
            Case Else
                Throw New NotImplementedException(String.Format("Location {0} is not implemented.", location))
        End Select
    End Function

    ''' <summary>
    ''' Uses the = operator, so comparing with Nothing returns False.
    ''' </summary>
    Public Overloads Function Equals(ByVal settings As OffsetSettings) As Boolean
        Return Me = settings
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' TryCast yields Nothing for a non-OffsetSettings object, and the = operator then returns
        ' False because Me is never Nothing.
        Dim settings As OffsetSettings = TryCast(obj, OffsetSettings)
        Return settings = Me
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes the same four values that = compares, so instances that are equal under = get the
        ' same hash.
        Return New Tuple(Of Double, Double, Double, Double)(Me.LeftSideOffset, Me.RightSideOffset, Me.TopOffset, Me.BottomOffset).GetHashCode
    End Function

    ''' <summary>
    ''' Checks the sides in turn and returns False at the first one outside the tolerance. A Nothing
    ''' argument throws when its first property is read.
    ''' </summary>
    Public Function EqualWithinTolerance(ByVal settings As OffsetSettings, ByVal tolerance As Double) As Boolean

        If Not CommonLibrary.GeneralMath.EqualWithinTolerance(Me.RightSideOffset, settings.RightSideOffset, tolerance) Then
            Return False
        ElseIf Not CommonLibrary.GeneralMath.EqualWithinTolerance(Me.LeftSideOffset, settings.LeftSideOffset, tolerance) Then
            Return False
        ElseIf Not CommonLibrary.GeneralMath.EqualWithinTolerance(Me.TopOffset, settings.TopOffset, tolerance) Then
            Return False
        ElseIf Not CommonLibrary.GeneralMath.EqualWithinTolerance(Me.BottomOffset, settings.BottomOffset, tolerance) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Negates every side, so adding the result to this instance with + gives each side summed with
    ''' its own negation.
    ''' </summary>
    Public Function GenerateInverseOffsetSettings() As OffsetSettings

        Dim g As New OffsetSettings
        With g
            .LeftSideOffset = -Me.LeftSideOffset
            .RightSideOffset = -Me.RightSideOffset
            .TopOffset = -Me.TopOffset
            .BottomOffset = -Me.BottomOffset
        End With

        Return g

    End Function

    ''' <summary>
    ''' Each Double is narrowed to Single by Convert.ToSingle, so precision beyond Single range or
    ''' digits is lost. Top maps to HeadT and bottom to SillT.
    ''' </summary>
    Function GenerateCompSegSettings() As CompSettings

        Dim g As New CompSettings
        With g
            .LeftSideT = Convert.ToSingle(Me.LeftSideOffset)
            .RightSideT = Convert.ToSingle(Me.RightSideOffset)

            .HeadT = Convert.ToSingle(Me.TopOffset)
            .SillT = Convert.ToSingle(Me.BottomOffset)
        End With

        Return g

    End Function

    ''' <summary>
    ''' Copies through the setters, so each value passes through FixAproximationError and raises
    ''' PropertyChanged on this instance.
    ''' </summary>
    Public Overridable Sub CopyFromExisting(ByVal SourceSettings As OffsetSettings)

        Me.LeftSideOffset = SourceSettings.LeftSideOffset
        Me.RightSideOffset = SourceSettings.RightSideOffset
        Me.TopOffset = SourceSettings.TopOffset
        Me.BottomOffset = SourceSettings.BottomOffset

    End Sub

    ''' <summary>
    ''' Creates the instance first and then fills it, so a subclass that overrides GetClonedInstance
    ''' and CopyFromExisting gets a clone of its own type with its extra values.
    ''' </summary>
    Public Overridable Function Clone() As OffsetSettings

        Dim g As OffsetSettings = GetClonedInstance()

        g.CopyFromExisting(Me)

        Return g

    End Function

    Protected Overridable Function GetClonedInstance() As OffsetSettings

        Return New OffsetSettings()

    End Function

    ''' <summary>
    ''' Adds side by side through the setters, for example top 1 plus top 2 gives top 3. A Nothing
    ''' operand throws.
    ''' </summary>
    Shared Operator +(ByVal Item1 As OffsetSettings, _
                      ByVal Item2 As OffsetSettings) As OffsetSettings
        Dim g As New OffsetSettings

        With g

            .TopOffset = Item1.TopOffset + Item2.TopOffset
            .BottomOffset = Item1.BottomOffset + Item2.BottomOffset
            .LeftSideOffset = Item1.LeftSideOffset + Item2.LeftSideOffset
            .RightSideOffset = Item1.RightSideOffset + Item2.RightSideOffset

        End With

        Return g

    End Operator

    ''' <summary>
    ''' Subtracts side by side, for example left 5 minus left 2 gives left 3. A Nothing operand
    ''' throws.
    ''' </summary>
    Shared Operator -(ByVal Item1 As OffsetSettings, _
                      ByVal Item2 As OffsetSettings) As OffsetSettings

        Dim g As New OffsetSettings

        With g

            .TopOffset = Item1.TopOffset - Item2.TopOffset
            .BottomOffset = Item1.BottomOffset - Item2.BottomOffset
            .LeftSideOffset = Item1.LeftSideOffset - Item2.LeftSideOffset
            .RightSideOffset = Item1.RightSideOffset - Item2.RightSideOffset

        End With

        Return g

    End Operator

    Shared Operator =(ByVal Item1 As OffsetSettings, ByVal Item2 As OffsetSettings) As Boolean

        ' Two Nothing operands are equal, and exactly one Nothing operand is unequal. Only after
        ' these checks are both operands known to be non-Nothing.
        If Item1 Is Nothing AndAlso Item2 Is Nothing Then
            Return True
        End If

        If Item1 IsNot Nothing AndAlso Item2 Is Nothing Then
            Return False
        End If

        If Item1 Is Nothing AndAlso Item2 IsNot Nothing Then
            Return False
        End If

        ' Uses exact Double comparison, so values that differ by any amount are unequal.
        ' EqualWithinTolerance handles the approximate case.
        If Item1.TopOffset <> Item2.TopOffset Then Return False
        If Item1.BottomOffset <> Item2.BottomOffset Then Return False
        If Item1.LeftSideOffset <> Item2.LeftSideOffset Then Return False
        If Item1.RightSideOffset <> Item2.RightSideOffset Then Return False

        Return True

    End Operator

    ''' <summary>
    ''' Defined as the negation of =, so the handling of Nothing is the same.
    ''' </summary>
    Shared Operator <>(ByVal Item1 As OffsetSettings, ByVal Item2 As OffsetSettings) As Boolean

        If Item1 = Item2 Then
            Return False
        Else
            Return True
        End If

    End Operator

    Overrides Function ToString() As String
        ' Invariant culture keeps the decimal separator a period, so the commas separate only the
        ' four values, in the order Parse reads them.
        Return dLeftSideOffset.ToString(Globalization.CultureInfo.InvariantCulture) & "," & dRightSideOffset.ToString(Globalization.CultureInfo.InvariantCulture) & "," & dTopOffset.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _
            dBottomOffset.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

#Region "INotifyPropertyChanged Members"
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

#Region "Serialization"

    ''' <summary>
    ''' Writes an OffsetSetting element with one child per side, each holding its number in a Value
    ''' attribute, in the layout LoadSerialization reads.
    ''' </summary>
    Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

        Dim objSB As New Text.StringBuilder
        Dim objWriter As System.Xml.XmlWriter
        objWriter = System.Xml.XmlWriter.Create(objSB, CommonLibrary.XmlSettingHelper.GetSettings)

        With objWriter

            .WriteStartElement("OffsetSetting")

            .WriteStartElement("LeftSideOffset", Nothing)
            .WriteAttributeString("Value", Me.dLeftSideOffset.ToString(Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            .WriteStartElement("RightSideOffset", Nothing)
            .WriteAttributeString("Value", Me.dRightSideOffset.ToString(Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            .WriteStartElement("TopOffset", Nothing)
            .WriteAttributeString("Value", Me.dTopOffset.ToString(Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            .WriteStartElement("BottomOffset", Nothing)
            .WriteAttributeString("Value", Me.dBottomOffset.ToString(Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            .WriteEndElement()

            ' The writer is flushed and closed before the builder is read, so all buffered output
            ' is in the returned string.
            .Flush()
            .Close()

            Return objSB.ToString

        End With


    End Function

    ''' <summary>
    ''' Parses the text as XML and passes the root element to the node overload. Malformed XML
    ''' throws from LoadXml.
    ''' </summary>
    Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String

        Dim doc As New Xml.XmlDocument
        doc.LoadXml(ADPSerialization)

        Return LoadSerialization(doc.DocumentElement, CheckPKUpdate)

    End Function

    ''' <summary>
    ''' Reads only a node named OffsetSetting. Any other node leaves all values unchanged.
    ''' </summary>
    Function LoadSerialization(ByVal ADPNode As Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim sMessage As String = ""

        If ADPNode.Name = "OffsetSetting" Then

            Dim objNode As Xml.XmlNode
            Dim sValue As String

            For Each objNode In ADPNode.ChildNodes

                ' Cleared on each child, so a child without a Value attribute cannot reuse the
                ' previous child's value.
                sValue = ""

                If Not IsNothing(objNode.Attributes("Value")) Then
                    sValue = objNode.Attributes("Value").Value
                End If

                Select Case objNode.Name

                    Case "LeftSideOffset"
                        ' An empty or missing value leaves that side as it was. Child elements
                        ' with other names are ignored.
                        If sValue.Length > 0 Then
                            ' Sets the field directly, so loading skips FixAproximationError and
                            ' raises no PropertyChanged.
                            Me.dLeftSideOffset = Double.Parse(sValue, Globalization.CultureInfo.InvariantCulture)
                        End If

                    Case "RightSideOffset"
                        If sValue.Length > 0 Then
                            Me.dRightSideOffset = Double.Parse(sValue, Globalization.CultureInfo.InvariantCulture)
                        End If

                    Case "TopOffset"
                        If sValue.Length > 0 Then
                            Me.dTopOffset = Double.Parse(sValue, Globalization.CultureInfo.InvariantCulture)
                        End If

                    Case "BottomOffset"
                        If sValue.Length > 0 Then
                            Me.dBottomOffset = Double.Parse(sValue, Globalization.CultureInfo.InvariantCulture)
                        End If

                End Select

            Next

        End If

        ' Nothing in this method assigns a message, so the result is the empty string.
        Return sMessage

    End Function

#End Region

End Class
