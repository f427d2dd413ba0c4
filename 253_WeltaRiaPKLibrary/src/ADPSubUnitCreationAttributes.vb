' Stores a sub-unit's type, name, separate-display flag, parent-update flag and grid position, and
' converts them to and from an XML fragment. GetSerialization writes one Value element per setting
' under an ADPSubUnitCreationAttributes root, with Row and Column nested inside GridPosition, and
' LoadSerialization reads the same names back. Top-level settings keep their current values when
' their Value is missing or empty. The grid position, however, is replaced as a whole whenever its
' element is present.
Imports System.Text
Imports System.Xml
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKInterface

#Region " ADP Drawing Settings class"
Public Class ADPSubUnitCreationAttributes

#Region " Constructors, Property Accessors "

    Public Sub New()

    End Sub

    Private oSubUnitType As SubUnitTypes = Nothing
    Public Property SubUnitType() As SubUnitTypes
        Get
            Return Me.oSubUnitType
        End Get
        Set(ByVal value As SubUnitTypes)
            If Me.oSubUnitType <> value Then
                Me.oSubUnitType = value
            End If
        End Set
    End Property

    Private sSubUnitName As String = String.Empty
    Public Property SubUnitName() As String
        Get
            Return Me.sSubUnitName
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning
            ' Nothing while the name is empty leaves it as the empty string.
            If Me.sSubUnitName <> value Then
                Me.sSubUnitName = value
            End If
        End Set
    End Property

    Private bShownSeparate As Boolean = False
    Public Property ShownSeparate() As Boolean
        Get
            Return Me.bShownSeparate
        End Get
        Set(ByVal value As Boolean)
            Me.bShownSeparate = value
        End Set
    End Property

    Private bUpdateParentADP As Boolean = True
    Public Property UpdateParentADP() As Boolean
        Get
            Return Me.bUpdateParentADP
        End Get
        Set(ByVal value As Boolean)
            If Me.bUpdateParentADP <> value Then
                Me.bUpdateParentADP = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at row -1 and column -1, the same values the loader begins with before reading Row
    ''' and Column.
    ''' </summary>
    Private oGridPosition As WeltaRia.GridPosition = New WeltaRia.GridPosition(-1, -1)
    Public Property GridPosition() As GridPosition
        Get
            Return oGridPosition
        End Get
        Set(ByVal value As GridPosition)
            ' IsNot compares references, so the setter keeps the caller's instance itself; later
            ' changes made through that object show up here.
            If Me.oGridPosition IsNot value Then
                Me.oGridPosition = value
            End If
        End Set
    End Property

#End Region

#Region " Serialization Functions "

    Public Function GetSerialization(ForStandard As Boolean, ForHashCode As Boolean) As String

        Dim zBuilder As New StringBuilder
        Dim xWriter As XmlWriter = XmlWriter.Create(zBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)
        ' WriteStartDocument replaced to enable partial file creation, not full xml documentation
        xWriter.WriteStartElement("ADPSubUnitCreationAttributes")
        xWriter.WriteStartElement("SubUnitType")
        xWriter.WriteAttributeString("Value", CInt(Me.SubUnitType).ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("SubUnitName")
        xWriter.WriteAttributeString("Value", Me.SubUnitName)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("ShownSeparate")
        xWriter.WriteAttributeString("Value", Me.ShownSeparate.ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("UpdateParentADP")
        xWriter.WriteAttributeString("Value", Me.UpdateParentADP.ToString)
        xWriter.WriteEndElement()
        ' Row and Column are nested elements, so the defaults serialize as <GridPosition><Row
        ' Value="-1"/><Column Value="-1"/></GridPosition>.
        xWriter.WriteStartElement("GridPosition")
        xWriter.WriteStartElement("Row")
        xWriter.WriteAttributeString("Value", Me.GridPosition.Row.ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("Column")
        xWriter.WriteAttributeString("Value", Me.GridPosition.Column.ToString)
        xWriter.WriteEndElement()
        ' The first call closes GridPosition and the second closes the root; no document end is
        ' written, so the output stays a fragment.
        xWriter.WriteEndElement()
        xWriter.WriteEndElement()
        ' WriteEndDocument replaced to enable partial file creation, not full xml documentation
        xWriter.Flush()
        xWriter.Close()

        Return zBuilder.ToString

    End Function

    Public Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String

        Dim oXmlDoc As New XmlDocument
        oXmlDoc.LoadXml(ADPSerialization)

        Return LoadSerialization(oXmlDoc.DocumentElement, CheckPKUpdate)

    End Function

    ''' <summary>
    ''' Ignores a node with any other name; the returned zVersion is the empty string, as nothing in
    ''' the method assigns it.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim zVersion As String = ""

        If ADPNode.Name = "ADPSubUnitCreationAttributes" Then
            For Each oChildNode As XmlNode In ADPNode.ChildNodes
                Dim zValue As String = ""
                ' A missing Value attribute leaves zValue empty, so the setting keeps its current
                ' value.
                If Not IsNothing(oChildNode.Attributes("Value")) Then
                    zValue = oChildNode.Attributes("Value").Value
                End If
                Select Case oChildNode.Name
                    Case "SubUnitType"
                        If zValue.Length > 0 Then
                            Me.SubUnitType = CType(CInt(zValue), WeltaRia.SubUnitTypes)
                        End If
                    Case "SubUnitName" : If zValue.Length > 0 Then Me.SubUnitName = zValue
                    Case "ShownSeparate" : If zValue.Length > 0 Then Me.ShownSeparate = Boolean.Parse(zValue)
                    Case "UpdateParentADP" : If zValue.Length > 0 Then Me.UpdateParentADP = Boolean.Parse(zValue)
                    Case "GridPosition"
                        ' A fresh position starting at (-1, -1) is built each time, so a missing
                        ' Row or Column comes out as -1 rather than the old value.
                        Dim oPosition As New WeltaRia.GridPosition(-1, -1)
                        For Each oDPNode As XmlNode In oChildNode.ChildNodes
                            Select Case oDPNode.Name
                                ' Unlike the top-level settings, Row and Column read their Value
                                ' attribute without a null check, so a missing attribute or
                                ' non-numeric text throws.
                                Case "Row" : oPosition.Row = CInt(oDPNode.Attributes("Value").Value)
                                Case "Column" : oPosition.Column = CInt(oDPNode.Attributes("Value").Value)
                            End Select
                        Next
                        Me.GridPosition = oPosition
                End Select
            Next
        End If

        Return zVersion

    End Function

#End Region

End Class

#End Region
