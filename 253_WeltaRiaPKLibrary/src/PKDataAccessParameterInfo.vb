Option Explicit On
Option Strict On

Imports System.Data

''' <summary>
''' Describes one data access parameter as a type, a name and a value.
''' </summary>
Public Class PKDataAccessParameterInfo

#Region " *** Public Declarations *** "

    ''' <summary>
    ''' Holds the datatype for this parameter.
    ''' </summary>
    ''' <remarks></remarks>
    Public DbType As DbType

    ''' <summary>
    ''' Holds the name of this parameter.
    ''' </summary>
    ''' <remarks></remarks>
    Public ParameterName As String

    ''' <summary>
    ''' Holds the value for this parameter.
    ''' </summary>
    ''' <remarks></remarks>
    Public ParameterValue As Object

#End Region

#Region " *** Constructors *** "

    ''' <summary>
    ''' Stores the three values exactly as given, with no checks on the name or value.
    ''' </summary>
    Public Sub New(ByVal DbType As DbType, ByVal ParameterName As String, ByVal ParameterValue As Object)

        Me.DbType = DbType
        Me.ParameterName = ParameterName
        Me.ParameterValue = ParameterValue

    End Sub

#End Region

End Class
