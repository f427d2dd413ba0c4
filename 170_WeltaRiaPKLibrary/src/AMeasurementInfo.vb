' Holds a measurement's sizing method and whether the user chose it, and saves and restores that
' as XML. GetMeasurementInfo builds the concrete class for a MeasurementSizingMethods value.
' GetSerialization writes a MeasurementInfo element tagged with the concrete type's assembly and
' class name. GetFromSerialization reads those names to recreate the same type, then calls
' LoadSerialization to restore the fields. Subclasses add their own data through the
' AppendCustomSerialization and LoadCustomSerialization hooks, which run inside the same root
' element.
Imports ZALDETIA.CommonLibrary
Imports System.Text
Imports System.Xml
Imports System.Reflection

Public MustInherit Class AMeasurementInfo
    Implements IMeasurementInfo

#Region " Class Management "

    ''' <summary>
    ''' Return object of the derived class that implements the given sizing method
    ''' </summary>
    ''' <param name="SizingMethod">MeasurementSizingMethods Option</param>
    ''' <param name="SizingMethodSetByUser">Whether the user chose the sizing method</param>
    Public Shared Function GetMeasurementInfo(ByVal SizingMethod As MeasurementSizingMethods, _
                                              ByVal SizingMethodSetByUser As Boolean) As AMeasurementInfo

        ' Any sizing method without a matching Case, such as NotSpecified, leaves this Nothing, so
        ' the function returns Nothing.
        Dim NewRuleInfo As IMeasurementInfo = Nothing

        Select Case SizingMethod
            Case MeasurementSizingMethods.Standard
                NewRuleInfo = New StandardMeasurementInfo()
            Case MeasurementSizingMethods.Fixed
                NewRuleInfo = New FixedMeasurementInfo()
            Case MeasurementSizingMethods.Proportional
                NewRuleInfo = New ProportionalMeasurementInfo()
        End Select

        ' The user flag is only set when an object was created, which avoids a null reference for
        ' unmatched methods.
        If NewRuleInfo IsNot Nothing Then
            NewRuleInfo.SizingMethodSetByUser = SizingMethodSetByUser
        End If

        Return NewRuleInfo
    End Function


    Public Sub New()
    End Sub

#End Region

#Region "Public Variables"

    ''' <summary>
    ''' The base class reports NotSpecified, and each concrete subclass overrides this with its own
    ''' value.
    ''' </summary>
    Public Overridable ReadOnly Property SizingMethod() As MeasurementSizingMethods Implements IMeasurementInfo.SizingMethod
        Get
            Return MeasurementSizingMethods.NotSpecified
        End Get
    End Property

    Public Property SizingMethodSetByUser() As Boolean Implements IMeasurementInfo.SizingMethodSetByUser
        Get
            Return m_SizingMethodSetByUser
        End Get
        Set(ByVal value As Boolean)
            m_SizingMethodSetByUser = value
        End Set
    End Property
    Private m_SizingMethodSetByUser As Boolean

    ''' <summary>Why the sizing method is what it is (253's IMeasurementInfo names it; this older class lacked it).</summary>
    Public Property SizingMethodReason() As MeasurementSizingMethodReasons Implements IMeasurementInfo.SizingMethodReason

#End Region

#Region "Serialization Functions"

    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String Implements IMeasurementInfo.GetSerialization

        'This line causes us to lose encoding ability 
        Dim xmlOut As New StringBuilder
        Dim writer As XmlWriter = XmlWriter.Create(xmlOut, XmlSettingHelper.GetSettings())

        writer.WriteStartElement("MeasurementInfo")

        ' The runtime type is recorded so that GetFromSerialization can rebuild the derived class
        ' rather than the abstract base.
        Dim typeChange As Type = Me.GetType
        writer.WriteAttributeString("AssemblyName", typeChange.Assembly.FullName)
        writer.WriteAttributeString("ClassName", typeChange.FullName)

        ' Only True is written, so a load with no such child leaves the field at its default of
        ' False.
        If m_SizingMethodSetByUser = True Then writer.WriteNodeValueAttr( "SizingMethodSetByUser", m_SizingMethodSetByUser.ToString, False)

        ' Runs after the root attributes and before WriteEndElement, so subclass output nests
        ' inside MeasurementInfo.
        AppendCustomSerialization(writer, ForStandard, ForHashCode)

        ' root node
        writer.WriteEndElement()
        ' Flushing and closing push the buffered XML into xmlOut before ToString reads it.
        writer.Flush()
        writer.Close()
        Return xmlOut.ToString

    End Function

    ''' <summary>
    ''' The base adds nothing, and ForStandard and ForHashCode pass through for overrides to use.
    ''' </summary>
    Public Overridable Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, _
                                                     ByVal ForHashCode As Boolean)
    End Sub

    ''' <summary>
    ''' Restores fields from the children of a MeasurementInfo node and returns the messages
    ''' gathered from the custom loader. Any other node name returns an empty string and changes
    ''' nothing.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String Implements IMeasurementInfo.LoadSerialization

        Dim retMessage As String = ""
        Dim foundValue As String

        If ADPNode.Name = "MeasurementInfo" Then
            For Each childNode As XmlNode In ADPNode.ChildNodes

                ' A child with no Value attribute yields an empty string instead of a null
                ' reference.
                If IsNothing(childNode.Attributes("Value")) Then
                    foundValue = ""
                Else
                    foundValue = childNode.Attributes("Value").Value
                End If

                Select Case childNode.Name
                    Case "SizingMethodSetByUser"
                        ' Boolean.Parse accepts only "True" or "False" in any letter case and
                        ' raises a FormatException for other text, including an empty value.
                        m_SizingMethodSetByUser = Boolean.Parse(foundValue)

                    Case Else
                        ' Unrecognised children go to the subclass hook, and their messages are
                        ' joined in document order.
                        retMessage &= Me.LoadCustomSerialization(childNode, foundValue, CheckPKUpdate)
                End Select

            Next
        End If

        Return retMessage
    End Function

    Public Overridable Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, _
                                                        ByVal CheckPKUpdate As Boolean) As String
        Return ""
    End Function

    ''' <summary>
    ''' Recreates an object from XML written by GetSerialization, using its AssemblyName and
    ''' ClassName attributes. Returns Nothing when the node name differs, an attribute is missing,
    ''' or the class is not found.
    ''' </summary>
    Public Shared Function GetFromSerialization(ByVal DrawingDetailNode As XmlNode, ByVal CheckPKUpdate As Boolean, _
                                                ByVal ParamArray ConstructorOptions() As Object) As AMeasurementInfo

        Dim RetNode As AMeasurementInfo

        If DrawingDetailNode.Name = "MeasurementInfo" Then
            RetNode = Nothing

            If DrawingDetailNode.Attributes("AssemblyName") IsNot Nothing And _
               DrawingDetailNode.Attributes("ClassName") IsNot Nothing Then

                Dim TypedAssembly As Assembly = Assembly.Load(DrawingDetailNode.Attributes("AssemblyName").Value)
                If Not TypedAssembly Is Nothing Then
                    ' With throwOnError False, an unknown class name gives Nothing rather than an
                    ' exception.
                    Dim InfoType As Type = TypedAssembly.GetType(DrawingDetailNode.Attributes("ClassName").Value, False, False)
                    ' Only concrete types derived from AMeasurementInfo are created, so the
                    ' DirectCast below cannot fail on an unrelated type.
                    If InfoType IsNot Nothing AndAlso Not InfoType.IsAbstract AndAlso _
                       GetType(AMeasurementInfo).IsAssignableFrom(InfoType) Then
                        ' ConstructorOptions are passed as constructor arguments. The three
                        ' subclasses here have only parameterless constructors, so they are
                        ' created with no options.
                        RetNode = DirectCast(TypedAssembly.CreateInstance _
                                            (DrawingDetailNode.Attributes("ClassName").Value, _
                                             False, _
                                             BindingFlags.CreateInstance, _
                                             Nothing, _
                                             ConstructorOptions, _
                                             Nothing, _
                                             Nothing), AMeasurementInfo)
                    End If
                End If
            End If

            If Not IsNothing(RetNode) Then
                ' The messages returned by LoadSerialization are not passed back to the caller.
                RetNode.LoadSerialization(DrawingDetailNode, CheckPKUpdate)
                Return RetNode
            End If
        End If

        Return Nothing

    End Function

#End Region

End Class

''' <summary>
''' Adds no data of its own, so its XML holds only the base content; the Fixed and Proportional
''' classes follow the same pattern.
''' </summary>
Public Class StandardMeasurementInfo
    Inherits AMeasurementInfo

#Region " Class Management "


    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Public Variables"

    Public Overrides ReadOnly Property SizingMethod() As MeasurementSizingMethods
        Get
            Return MeasurementSizingMethods.Standard
        End Get
    End Property

#End Region


End Class

Public Class FixedMeasurementInfo
    Inherits AMeasurementInfo

#Region " Class Management "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Public Variables"

    Public Overrides ReadOnly Property SizingMethod() As MeasurementSizingMethods
        Get
            Return MeasurementSizingMethods.Fixed
        End Get
    End Property

#End Region


End Class

Public Class ProportionalMeasurementInfo
    Inherits AMeasurementInfo

#Region " Class Management "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Public Variables"

    Public Overrides ReadOnly Property SizingMethod() As MeasurementSizingMethods
        Get
            Return MeasurementSizingMethods.Proportional
        End Get
    End Property

#End Region


End Class
