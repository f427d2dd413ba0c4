Imports System.Text
Imports System.Globalization
Imports System.Xml
Imports ZALDETIA.CommonLibrary.XmlSettingHelper

''' <summary>
''' Four edge offsets, with arithmetic, comparison, inversion, string parsing and XML
''' persistence.
''' </summary>
Public Class OffsetSettings
    Implements ComponentModel.INotifyPropertyChanged

#Region "Constructors"
    ''' <summary>
    ''' Generic constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor with variables to define left side, right side, top and bottom offsets
    ''' </summary>
    ''' <param name="NewLeftSideOffset"></param>
    ''' <param name="NewRightSideOffset"></param>
    ''' <param name="NewTopOffset"></param>
    ''' <param name="NewBottomOffset"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewLeftSideOffset As Double, ByVal NewRightSideOffset As Double, ByVal NewTopOffset As Double, ByVal NewBottomOffset As Double)
        ' Assigns the fields directly. No PropertyChanged is raised and FixAproximationError
        ' is not applied to these values.
        Me.dLeftSideOffset = NewLeftSideOffset
        Me.dRightSideOffset = NewRightSideOffset
        Me.dTopOffset = NewTopOffset
        Me.dBottomOffset = NewBottomOffset
    End Sub
#End Region

#Region "Local Private Variables (not exposed publicly)"
    ''' <summary>
    ''' Variable for LeftSideOffset
    ''' </summary>
    ''' <remarks></remarks>
    Private dLeftSideOffset As Double
    ''' <summary>
    ''' Variable for RightSideOffset
    ''' </summary>
    ''' <remarks></remarks>
    Private dRightSideOffset As Double
    ''' <summary>
    ''' Variable for TopOffset
    ''' </summary>
    ''' <remarks></remarks>
    Private dTopOffset As Double
    ''' <summary>
    ''' Variable for BottomOffset
    ''' </summary>
    ''' <remarks></remarks>
    Private dBottomOffset As Double
#End Region

#Region "Public Variables and Properties"
    ''' <summary>
    ''' Returns an empty OffsetSetting object where all offsets are 0
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property EmptyOffsetSettings() As OffsetSettings
        Get
            ' Builds a new instance on every call, so changing the returned object does not
            ' affect later calls.
            Return New OffsetSettings(0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Property for LeftSideOffset. Used to offset series from left side
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LeftSideOffset() As Double
        Get
            Return dLeftSideOffset
        End Get
        Set(ByVal Value As Double)
            ' Every property setter passes the value through FixAproximationError. The
            ' operators, inversion, copy and Parse all assign through these setters.
            dLeftSideOffset = SharedLibrary.MathHelpers.FixAproximationError(Value)
            OnPropertyChanged("LeftSideOffset")
        End Set
    End Property

    ''' <summary>
    ''' Property for RightSideOffset. Used to offset series from right side
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RightSideOffset() As Double
        Get
            Return dRightSideOffset
        End Get
        Set(ByVal value As Double)
            dRightSideOffset = SharedLibrary.MathHelpers.FixAproximationError(value)
            OnPropertyChanged("RightSideOffset")
        End Set
    End Property

    ''' <summary>
    ''' Property for TopOffset. Used to offset series from the top
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TopOffset() As Double
        Get
            Return dTopOffset
        End Get
        Set(ByVal value As Double)
            dTopOffset = SharedLibrary.MathHelpers.FixAproximationError(value)
            OnPropertyChanged("TopOffset")
        End Set
    End Property

    ''' <summary>
    ''' Property for BottomOffset. Used to offset series from the bottom
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BottomOffset() As Double
        Get
            Return dBottomOffset
        End Get
        Set(ByVal value As Double)
            dBottomOffset = SharedLibrary.MathHelpers.FixAproximationError(value)
            OnPropertyChanged("BottomOffset")
        End Set
    End Property

#End Region

#Region "Shared Functions"

#End Region

#Region "Overriden Virtual Properties and Functions"

#End Region

#Region "Public Shared Functions"
    ''' <summary>
    ''' Equals function
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Equals(ByVal settings As OffsetSettings) As Boolean
        ' Overloads Object.Equals rather than overriding it. A call through an Object
        ' reference therefore uses reference equality. Values are compared exactly, with no
        ' tolerance.
        Equals = settings.BottomOffset = Me.dBottomOffset
        Equals = Equals And settings.TopOffset = Me.dTopOffset
        Equals = Equals And settings.LeftSideOffset = Me.dLeftSideOffset
        Equals = Equals And settings.RightSideOffset = Me.dRightSideOffset
    End Function


    ''' <summary>
    ''' Used to invert the offset settings. Useful when dealing with items on opposite sides of the door(handle base, hinge side door stops)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerateInverseOffsetSettings() As OffsetSettings
        ' Each offset is negated. Example: 3, -1.5, 0, 2 becomes -3, 1.5, 0, -2.
        Dim newOffsets As New OffsetSettings
        newOffsets.LeftSideOffset = Me.LeftSideOffset * -1
        newOffsets.RightSideOffset = Me.RightSideOffset * -1
        newOffsets.TopOffset = Me.TopOffset * -1
        newOffsets.BottomOffset = Me.BottomOffset * -1
        Return newOffsets
    End Function

    ''' <summary>
    ''' Used to generate array of settings required by ProductLogicHelper for compound segment creation
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerateCompSegSettings() As CompSettings
        ' Maps left to LeftSideT, right to RightSideT, top to HeadT and bottom to SillT.
        Return New CompSettings With {
            .LeftSideT = Me.LeftSideOffset,
            .RightSideT = Me.RightSideOffset,
            .HeadT = Me.TopOffset,
            .SillT = Me.BottomOffset}
    End Function

    ''' <summary>
    ''' Used to replicate values from another OffsetSetting object
    ''' </summary>
    ''' <param name="SourceSettings"></param>
    ''' <remarks></remarks>
    Public Sub CopyFromExisting(ByVal SourceSettings As OffsetSettings)
        ' Goes through the setters, so this raises four PropertyChanged events on this
        ' instance.
        Me.LeftSideOffset = SourceSettings.LeftSideOffset
        Me.RightSideOffset = SourceSettings.RightSideOffset
        Me.TopOffset = SourceSettings.TopOffset
        Me.BottomOffset = SourceSettings.BottomOffset
    End Sub


    ''' <summary>
    ''' Used to make a clone of the item and return the clone 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As OffsetSettings
        ' The clone is a new instance, so it has no PropertyChanged handlers attached.
        Dim newClone As New OffsetSettings
        newClone.CopyFromExisting(Me)
        Return newClone
    End Function

    ''' <summary>
    ''' Used to add two offset settings objects together by adding up each offset value separately
    ''' </summary>
    ''' <param name="Item1"></param>
    ''' <param name="Item2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator +(ByVal Item1 As OffsetSettings, ByVal Item2 As OffsetSettings) As OffsetSettings
        ' Each edge is added on its own. Example: top 1 + 2 = 3, and left -0.5 + 0.5 = 0.
        Dim newItem As New OffsetSettings
        newItem.TopOffset = Item1.TopOffset + Item2.TopOffset
        newItem.BottomOffset = Item1.BottomOffset + Item2.BottomOffset
        newItem.LeftSideOffset = Item1.LeftSideOffset + Item2.LeftSideOffset
        newItem.RightSideOffset = Item1.RightSideOffset + Item2.RightSideOffset
        Return newItem
    End Operator

    ''' <summary>
    ''' Used to subtract the the difference between 1st and 2nd offset setting objects 
    ''' </summary>
    ''' <param name="Item1"></param>
    ''' <param name="Item2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator -(ByVal Item1 As OffsetSettings, ByVal Item2 As OffsetSettings) As OffsetSettings
        ' Each edge is Item1 minus Item2. Example: top 3 - 1 = 2.
        Dim newItem As New OffsetSettings
        newItem.TopOffset = Item1.TopOffset - Item2.TopOffset
        newItem.BottomOffset = Item1.BottomOffset - Item2.BottomOffset
        newItem.LeftSideOffset = Item1.LeftSideOffset - Item2.LeftSideOffset
        newItem.RightSideOffset = Item1.RightSideOffset - Item2.RightSideOffset
        Return newItem
    End Operator

    ''' <summary>
    ''' Used to compare two offset settings objects. Returns true if they match, false if they do not
    ''' </summary>
    ''' <param name="Item1"></param>
    ''' <param name="Item2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator =(ByVal Item1 As OffsetSettings, ByVal Item2 As OffsetSettings) As Boolean
        ' Exact comparison of all four edges. Stops at the first edge that differs.
        If Item1.TopOffset <> Item2.TopOffset Then Return False
        If Item1.BottomOffset <> Item2.BottomOffset Then Return False
        If Item1.LeftSideOffset <> Item2.LeftSideOffset Then Return False
        If Item1.RightSideOffset <> Item2.RightSideOffset Then Return False
        Return True
    End Operator

    ''' <summary>
    ''' Nor equals operator as required by comparison operator rule.
    ''' </summary>
    ''' <param name="Item1"></param>
    ''' <param name="Item2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator <>(ByVal Item1 As OffsetSettings, ByVal Item2 As OffsetSettings) As Boolean
        Return Not Item1 = Item2
    End Operator

    ''' <summary>
    ''' Used to generate string representation of an OffsetSetting object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' The order left, right, top, bottom matches the index order that Parse reads. Both
        ' use the invariant culture, so a decimal comma cannot split a value.
        Return dLeftSideOffset.ToString(CultureInfo.InvariantCulture) & "," & dRightSideOffset.ToString(CultureInfo.InvariantCulture) & "," & dTopOffset.ToString(CultureInfo.InvariantCulture) & "," & dBottomOffset.ToString(CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "Public Shared Parse function for string-built Offset Setting"

    Public Shared Function Parse(ByVal SourceString As String) As OffsetSettings
        ' RemoveEmptyEntries skips empty fields, so "1,,2,3,4" still gives four values.
        Dim arrStrVals As String() = SourceString.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
        ' Any count other than exactly four returns Nothing. A non-numeric field makes
        ' Double.Parse throw.
        If arrStrVals.Length = 4 Then
            Dim orcNewSetting As New OffsetSettings
            For Idx As Integer = 0 To arrStrVals.GetUpperBound(0)
                Select Case Idx
                    Case 0
                        orcNewSetting.LeftSideOffset = Double.Parse(arrStrVals(Idx), CultureInfo.InvariantCulture)
                    Case 1
                        orcNewSetting.RightSideOffset = Double.Parse(arrStrVals(Idx), CultureInfo.InvariantCulture)
                    Case 2
                        orcNewSetting.TopOffset = Double.Parse(arrStrVals(Idx), CultureInfo.InvariantCulture)
                    Case 3
                        orcNewSetting.BottomOffset = Double.Parse(arrStrVals(Idx), CultureInfo.InvariantCulture)
                End Select
            Next
            Return orcNewSetting
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Custom OnPropertyChanged Implementation"

    ''' <summary>PropertyChanged event for OffsetSettings.</summary>
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected OnChanged event for OffsetSettings. Fires when property name or properties is/are changed.
    ''' </summary>
    ''' <param name="PropertyName">String. Name of the property.</param>
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

#End Region

#Region "ADP Serialization Functions"
    ''' <summary>
    ''' Used to Generate string serialization of a offset setting for ADP file persistence
    ''' </summary>
    ''' <param name="ForStandard">Boolean value indicating whether serialization is for standard or not (Jobsite)</param>
    ''' <param name="ForHashCode">Boolean value indicating whether serialization is for hash-code creation purposes or not. If so, formatting is not assured to be consistent</param>
    ''' <returns>String value containing serialization</returns>
    ''' <remarks></remarks>
    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        Dim XMLSb As New StringBuilder
        ' Values are written with the invariant culture, so a file reads back the same on any
        ' locale through LoadSerialization.
        Dim XMLWriter As XmlWriter = XmlWriter.Create(XMLSb, GetSettings())
        XMLWriter.WriteStartElement("OffsetSetting")
        XMLWriter.WriteStartElement("LeftSideOffset", Nothing)
        XMLWriter.WriteAttributeString("Value", Me.dLeftSideOffset.ToString(CultureInfo.InvariantCulture))
        XMLWriter.WriteEndElement()
        XMLWriter.WriteStartElement("RightSideOffset", Nothing)
        XMLWriter.WriteAttributeString("Value", Me.dRightSideOffset.ToString(CultureInfo.InvariantCulture))
        XMLWriter.WriteEndElement()
        XMLWriter.WriteStartElement("TopOffset", Nothing)
        XMLWriter.WriteAttributeString("Value", Me.dTopOffset.ToString(CultureInfo.InvariantCulture))
        XMLWriter.WriteEndElement()
        XMLWriter.WriteStartElement("BottomOffset", Nothing)
        XMLWriter.WriteAttributeString("Value", Me.dBottomOffset.ToString(CultureInfo.InvariantCulture))
        XMLWriter.WriteEndElement()
        XMLWriter.WriteEndElement()
        ' The writer is flushed and closed before the builder is read, so the closing elements
        ' are in the returned string.
        XMLWriter.Flush()
        XMLWriter.Close()
        Return XMLSb.ToString
    End Function

    ''' <summary>
    ''' Used to Load Offset Setting Serialization
    ''' </summary>
    ''' <param name="ADPSerialization">String value containing serialization</param>
    ''' <param name="CheckPKUpdate">Boolean value indicating whether file serialization version may not match current pocket knowledge DLL state. If so more thorough check-pockets must be run</param>
    ''' <returns>String value representing any error messages</returns>
    ''' <remarks></remarks>
    Public Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String
        Dim xmlDoc As New XmlDocument
        ' With no resolver, external DTDs and entities are not fetched while loading.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.LoadXml(ADPSerialization)
        Return Me.LoadSerialization(xmlDoc.DocumentElement, CheckPKUpdate)
    End Function

    ''' <summary>
    ''' Used to Load Offset Setting Serialization
    ''' </summary>
    ''' <param name="ADPNode">XmlNode value containing serialization</param>
    ''' <param name="CheckPKUpdate">Boolean value indicating whether file serialization version may not match current pocket knowledge DLL state. If so more thorough check-pockets must be run</param>
    ''' <returns>String value representing any error messages</returns>
    ''' <remarks></remarks>
    Public Function LoadSerialization(ByVal ADPNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String
        ' Always returned empty by this method.
        Dim strMessage As String = ""
        ' A root not named OffsetSetting leaves every offset unchanged. Child elements with
        ' unknown names are ignored.
        If ADPNode.Name = "OffsetSetting" Then
            For Each xmlChild As XmlNode In ADPNode.ChildNodes
                Dim sValType As String = ""
                If Not IsNothing(xmlChild.Attributes("Value")) Then sValType = xmlChild.Attributes("Value").Value
                Select Case xmlChild.Name
                    Case "LeftSideOffset"
                        ' A missing or empty Value attribute keeps the current value. Fields
                        ' are set directly, so there is no PropertyChanged event and no
                        ' FixAproximationError. A non-numeric value makes Double.Parse throw.
                        If sValType.Length > 0 Then Me.dLeftSideOffset = Double.Parse(sValType, CultureInfo.InvariantCulture)
                    Case "RightSideOffset"
                        If sValType.Length > 0 Then Me.dRightSideOffset = Double.Parse(sValType, CultureInfo.InvariantCulture)
                    Case "TopOffset"
                        If sValType.Length > 0 Then Me.dTopOffset = Double.Parse(sValType, CultureInfo.InvariantCulture)
                    Case "BottomOffset"
                        If sValType.Length > 0 Then Me.dBottomOffset = Double.Parse(sValType, CultureInfo.InvariantCulture)
                End Select
            Next
        End If
        Return strMessage
    End Function
#End Region

End Class
