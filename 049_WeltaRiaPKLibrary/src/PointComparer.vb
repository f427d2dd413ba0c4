' Orders Point values for sorting by one axis and then the other, comparing each axis through
' Geometry.CompareFloat.
#Region " Imports statements "
Imports ZALDETIA.CommonLibrary

#End Region

#Region " Comments "
#End Region

#Region " Class Point Comparer CH0020 11/10/11 "
#End Region

Public Class PointComparer
  Implements IComparer(Of Point)

#Region " Members "
  ''' <summary>
  ''' Compare handles only X and Y; CompareFirst and CompareSecond fall through and compare every
  ''' pair as equal.
  ''' </summary>
  Public Enum CompareFirstType As Integer
    X = 0
    Y = 1
      ' Members the PK libraries name (appended).
      CompareFirst = 2
      CompareSecond = 3
  End Enum

  Private m_eCompareFirst As CompareFirstType


#End Region 'Members

#Region " Initialization "
  ''' <summary>
  ''' Leaves m_eCompareFirst at its default, X, so X is compared first.
  ''' </summary>
  Public Sub New()

  End Sub 'New

  Public Sub New(ByVal compareFirst As CompareFirstType)
    MyClass.New()
    m_eCompareFirst = compareFirst
  End Sub 'New

#End Region 'Initialization

#Region " Methods "

  ''' <summary>
  ''' In X mode, points (1, 5) and (1, 2) tie on X, so the Y comparison decides.
  ''' </summary>
  Public Function Compare(ByVal p1 As Point, ByVal p2 As Point) As Integer Implements IComparer(Of Point).Compare
    Select Case Me.m_eCompareFirst
      Case CompareFirstType.X
        If ZALDETIA.CommonLibrary.Geometry.CompareFloat(p1.X, p2.X) = 0 Then
          Return ZALDETIA.CommonLibrary.Geometry.CompareFloat(p1.Y, p2.Y)
        Else
          Return ZALDETIA.CommonLibrary.Geometry.CompareFloat(p1.X, p2.X)
        End If

      Case CompareFirstType.Y
        If ZALDETIA.CommonLibrary.Geometry.CompareFloat(p1.Y, p2.Y) = 0 Then
          Return ZALDETIA.CommonLibrary.Geometry.CompareFloat(p1.X, p2.X)
        Else
          Return ZALDETIA.CommonLibrary.Geometry.CompareFloat(p1.Y, p2.Y)
        End If
    End Select
    Return 0

  End Function

#End Region 'Methods

End Class
