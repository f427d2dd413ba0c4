Imports System.Xml
Imports System.Text
Imports ZALDETIA.CommonLibrary
Imports System.Drawing

''' <summary>
''' Implements the abstract class AADPDrawingDetail
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AADPDrawingDetail
    Implements IADPDrawingDetail
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Attributes"

    ''' <summary>
    ''' implements the PropertyChanged event
    ''' </summary>
    ''' <remarks></remarks>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Created eagerly because LoadSerialization loads straight into this field. If it has been
    ''' set to Nothing, loading a DrawingSettings node fails, while saving simply omits the
    ''' element.
    ''' </summary>
    Private oDrawingSettings As New ADPDrawingSettings

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the ADP DrawingSettings structure.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DrawingSettings() As ADPDrawingSettings Implements IADPDrawingDetail.DrawingSettings
        Get
            Return Me.oDrawingSettings
        End Get
        Set(ByVal NewValue As ADPDrawingSettings)
            ' Only a different instance raises PropertyChanged. Re-assigning the same object
            ' after changing it does not notify.
            If Not Me.oDrawingSettings Is NewValue Then
                Me.oDrawingSettings = NewValue
                Me.OnPropertyChanged("DrawingSettings")
            End If
        End Set
    End Property

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Returns the IComponent collection that is generated for this DrawingDetail (not the ADP).
    ''' </summary>
    ''' <param name="TargetADP">The ADP that is holding this DrawingDetail.</param>
    ''' <returns>IComponent</returns>
    ''' <remarks></remarks>
    Public Overridable Function GenerateComponents(ByVal TargetADP As AAdvacnedDrawingParametric) As IComponent() Implements IADPDrawingDetail.GenerateComponents
        ' The default is an empty array rather than Nothing, so callers can iterate without a
        ' check.
        Return New IComponent() {}
    End Function

    ''' <summary>
    ''' Returns a Generics List of method delegates for this object.
    ''' </summary>
    ''' <param name="TargetADP">The ADP that is holding this detail.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function DrawMe(ByVal TargetADP As AAdvacnedDrawingParametric) As ArrayList Implements IADPDrawingDetail.DrawMe
        Return New ArrayList()
    End Function

    Public Overridable Sub RegisterReferences(ByVal Settings As ADPRegisterReferencesSettings) Implements IADPDrawingDetail.RegisterReferences

    End Sub

#End Region

#Region " Protected Functions "

    ''' <summary>
    ''' Raises the PropertyChanged event.
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)

        'raise the event
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))

    End Sub

#End Region

#Region " Serialization "

    ''' <summary>
    ''' Produces &lt;ADPDrawingDetail
    ''' ClassName="..."&gt;&lt;DrawingSettings&gt;…&lt;/DrawingSettings&gt;custom
    ''' elements&lt;/ADPDrawingDetail&gt;, which LoadSerialization and GetFromSerialization read
    ''' back.
    ''' </summary>
    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String Implements IADPDrawingDetail.GetSerialization

        'init a string builder object
        Dim strbBuilder As New System.Text.StringBuilder

        'create the writer object
        Dim oWriter As XmlWriter = XmlWriter.Create(strbBuilder, XmlSettingHelper.GetSettings)

        'generalize the ADP
        Dim fakeADP As New GeneralShapeParametric

        'all write start element
        oWriter.WriteStartElement("ADPDrawingDetail")

        'write the class name
        Dim oType As System.Type = Me.GetType
        ' GetFromSerialization recreates the object from this full type name. Renaming the
        ' class or moving its namespace stops saved data from loading.
        oWriter.WriteAttributeString("ClassName", oType.FullName)

        'next write the drawing settings
        If Not Me.DrawingSettings Is Nothing Then
            oWriter.WriteStartElement("DrawingSettings")
            ' WriteRaw inserts the text unchecked, so it must be well-formed XML. The loader
            ' reads only its FirstChild, so it should have a single root element.
            oWriter.WriteRaw(Me.DrawingSettings.GetSerialization(ForStandard, ForHashCode))
            oWriter.WriteEndElement()
        End If

        'call the custom serialization function
        Me.AppendCustomSerialization(oWriter, ForStandard, ForHashCode)

        'end the ADP Drawing Detail element
        oWriter.WriteEndElement()

        'flush and close the writer
        oWriter.Flush()
        ' The writer must be closed before the builder is read, or buffered output is missing.
        oWriter.Close()

        'give the string builder to the string
        Return strbBuilder.ToString

    End Function

    Public Overridable Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        'do nothing here

    End Sub

    ''' <summary>
    ''' A node with the wrong name is ignored and yields no warnings and no changes.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String Implements IADPDrawingDetail.LoadSerialization

        Dim strWarnings As String = ""

        '---validation---
        If ADPNode.Name <> "ADPDrawingDetail" Then
            Return strWarnings
        End If

        'declare a node object
        Dim oNode As XmlNode

        'catch the node value
        Dim strValue As String

        'loop through the ADP nodes
        For Each oNode In ADPNode.ChildNodes

            'clear the strinf
            strValue = ""

            ' When there is no Value attribute, an empty string is passed to
            ' LoadCustomSerialization.
            If Not IsNothing(oNode.Attributes("Value")) Then
                strValue = oNode.Attributes("Value").Value
            End If

            'based on the name
            Select Case oNode.Name

                ' Only the first child is passed on, matching the single root written by
                ' GetSerialization.
                Case "DrawingSettings"

                    'load the drawing settings from the serialized values
                    Me.oDrawingSettings.LoadSerialization(oNode.FirstChild, CheckPKUpdate)

                ' Every other child node goes to the subclass, including ones it does not
                ' recognise.
                Case Else

                    'call a new function to deal with custom serializations for this ADP
                    strWarnings &= Me.LoadCustomSerialization(oNode, strValue, CheckPKUpdate)

            End Select

        Next

        Return strWarnings

    End Function

    ''' <summary>
    ''' Implement this function in IADPDrawingDetail to deal with each object's custom serialization.
    ''' </summary>
    ''' <param name="SourceNode">The XML node for which the coresponding object's attribute(s) will be retrieved.</param>
    ''' <param name="FoundStandardValue">The extracted Attributes.Value from SourceNode. This may be null.</param>
    ''' <param name="CheckPKUpdate"></param>
    ''' <returns>If there are warnings then list them one per line here.</returns>
    ''' <remarks></remarks>
    Public Overridable Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String Implements IADPDrawingDetail.LoadCustomSerialization

        Return ""

    End Function

    ''' <summary>
    ''' Returns a new ADPDrawingDetail object from XML serialization.
    ''' </summary>
    ''' <param name="DrawingDetailNode"></param>
    ''' <param name="CheckPKUpdate"></param>
    ''' <param name="ConstructorOptions"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFromSerialization(ByVal DrawingDetailNode As XmlNode, ByVal CheckPKUpdate As Boolean, ByVal ParamArray ConstructorOptions() As Object) As AADPDrawingDetail

        '---validation---
        If DrawingDetailNode.Name <> "ADPDrawingDetail" Then
            Return Nothing
        End If

        'declare a ane ADPDrawingDetail object
        Dim oDrawingDetail As AADPDrawingDetail = Nothing

        'the most important aspect of this process is to extract the Class Name attribute
        If Not DrawingDetailNode.Attributes("ClassName") Is Nothing Then

            'get the assembly that this class is in
            Dim oAssembly As Reflection.Assembly = GetType(AADPDrawingDetail).Assembly

            ' The type is looked up only in this assembly, with a case-sensitive name.
            ' ConstructorOptions must match a constructor of that type, for example the
            ' adorned ADP for the operation adorners. A type found here must derive from
            ' AADPDrawingDetail, or the assignment throws.
            If oAssembly IsNot Nothing Then

                ' create the instance based on the String Class Name in the serialization data.
                oDrawingDetail = oAssembly.CreateInstance( _
                    DrawingDetailNode.Attributes("ClassName").Value, _
                    False, _
                    System.Reflection.BindingFlags.CreateInstance, _
                    Nothing, _
                    ConstructorOptions, Nothing, Nothing)
            End If
        End If

        'we should have a drawing detail object now
        If Not IsNothing(oDrawingDetail) Then

            'load the serialization into the drawing detail
            oDrawingDetail.LoadSerialization(DrawingDetailNode, CheckPKUpdate)

            'return the detail
            Return oDrawingDetail

        End If

        ' Reached when ClassName is missing or names no type in this assembly. Callers must
        ' handle Nothing. Warnings from LoadSerialization are not returned from this function.
        Return Nothing

    End Function

#End Region

End Class
