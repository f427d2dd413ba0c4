' Records how a sub-unit is to be created, with defaults of Panel, an empty name and grid position
' (-1, -1), and round-trips these through XML. GetSerialization writes type and name as Value
' attributes and nests Row and Column under a GridPosition element. LoadSerialization reads that
' same shape back. The setters assign only when the value differs and raise no events.
Imports System.Xml
Imports System.Text

Public Class ADPSubUnitCreationAttributes

#Region "Attributes"

    Private oSubUnitType As SubUnitTypes
    Private sSubUnitName As String
    Private oGridPosition As GridPosition

#End Region

#Region "Properties"

    Public Property [SubUnitType]() As SubUnitTypes
        Get
            Return Me.oSubUnitType
        End Get
        Set(ByVal value As SubUnitTypes)
            If Not Me.oSubUnitType = value Then
                Me.oSubUnitType = value
            End If
        End Set
    End Property

    Public Property [SubUnitName]() As String
        Get
            Return Me.sSubUnitName
        End Get
        Set(ByVal value As String)
            If Not Me.sSubUnitName = value Then
                Me.sSubUnitName = value
            End If
        End Set
    End Property

    Public Property [GridPosition]() As GridPosition
        Get
            Return Me.oGridPosition
        End Get
        Set(ByVal value As GridPosition)
            ' Compares object identity with Is, not Row and Column, so a different GridPosition
            ' with the same coordinates still replaces the stored one. The getter hands out this
            ' same object, so changing its Row or Column changes this instance.
            If Not Me.oGridPosition Is value Then
                Me.oGridPosition = value
            End If
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        Me.oSubUnitType = SubUnitTypes.Panel
        Me.sSubUnitName = String.Empty
        Me.oGridPosition = New GridPosition(-1, -1)
    End Sub

#End Region

#Region "ISerializable Members"

    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

        Dim oStringBuilder As New System.Text.StringBuilder
        Dim oXMLWriter As XmlWriter = XmlWriter.Create(oStringBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)

        oXMLWriter.WriteStartElement("ADPSubUnitCreationAttributes")

        oXMLWriter.WriteStartElement("SubUnitType")
        oXMLWriter.WriteAttributeString("Value", CInt(Me.SubUnitType).ToString)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("SubUnitName")
        oXMLWriter.WriteAttributeString("Value", Me.SubUnitName)
        oXMLWriter.WriteEndElement()

        ' Nests the coordinates: a position at row 2, column 3 becomes a GridPosition element
        ' holding Row Value="2" and Column Value="3".
        oXMLWriter.WriteStartElement("GridPosition")

        oXMLWriter.WriteStartElement("Row")
        oXMLWriter.WriteAttributeString("Value", Me.GridPosition.Row.ToString)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("Column")
        oXMLWriter.WriteAttributeString("Value", Me.GridPosition.Column.ToString)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteEndElement()

        oXMLWriter.Flush()
        oXMLWriter.Close()

        Return oStringBuilder.ToString

    End Function

    Public Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String

        Dim oXMLDoc As XmlDocument = New XmlDocument()
        oXMLDoc.LoadXml(ADPSerialization)
        Return Me.LoadSerialization(oXMLDoc.DocumentElement, CheckPKUpdate)

    End Function

    ''' <summary>
    ''' Acts only when the node is named ADPSubUnitCreationAttributes. A missing or empty Value
    ''' keeps the current SubUnitType or SubUnitName, and unknown children are skipped.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim sMessage As String = ""

        If ADPNode.Name = "ADPSubUnitCreationAttributes" Then

            For Each xParentNode As XmlNode In ADPNode.ChildNodes
                Dim sValue As String = ""
                If Not IsNothing(xParentNode.Attributes("Value")) Then sValue = xParentNode.Attributes("Value").Value
                Select Case xParentNode.Name
                    Case "SubUnitType" : If sValue.Length > 0 Then Me.SubUnitType = CInt(sValue)
                    Case "SubUnitName" : If sValue.Length > 0 Then Me.SubUnitName = sValue
                    Case "GridPosition"
                        ' Each GridPosition element starts from a fresh (-1, -1), so a missing Row
                        ' or Column comes out as -1 rather than the old value. The whole object is
                        ' then swapped in, leaving any previously handed-out position unchanged.
                        Dim oGridPosition As New GridPosition(-1, -1)
                        For Each xChildNode As XmlNode In xParentNode.ChildNodes
                            Select Case xChildNode.Name
                                ' Unlike the fields above, Row and Column read their Value
                                ' attribute without a presence check. An element here with no
                                ' Value attribute therefore throws NullReferenceException.
                                Case "Row" : oGridPosition.Row = xChildNode.Attributes("Value").Value
                                Case "Column" : oGridPosition.Column = xChildNode.Attributes("Value").Value
                            End Select
                        Next
                        Me.GridPosition = oGridPosition
                End Select
            Next


        End If

        Return sMessage

    End Function

#End Region

End Class
