Public MustInherit Class AADPAdorner
    Inherits AAdvacnedDrawingParametric
    Implements IADPAdorner

#Region "Constructors"

    ''' <summary>
    ''' NewAdorningADP should not be Nothing, since DrawOrder reads from it on every get.
    ''' </summary>
    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric)

        oAdorningADP = NewAdorningADP

    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        ' Only the reference is dropped. The adorned parametric itself is not disposed here.
        oAdorningADP = Nothing

    End Sub

#End Region

#Region "Properties"

    Private oAdorningADP As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' Gets the ADP that this Adorner is adorning.
    ''' </summary>
    ''' <value></value>
    ''' <returns>The ADP this Adorner is adorning.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AdorningADP() As AAdvacnedDrawingParametric Implements IADPAdorner.AdorningADP
        Get
            Return oAdorningADP
        End Get
    End Property

#End Region

#Region "Functions"

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        ' Returning Nothing makes Clone return Nothing unless a subclass supplies an instance.
        Return Nothing
    End Function


#End Region

#Region "Extended Properties"

    ''' <summary>
    ''' Adorners are drawn on top of the ADP they adorn.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property DrawOrder() As Integer
        Get
            ''Adorners are drawn always on top.
            If AdorningADP.DrawOrder < Integer.MaxValue Then
                ' The order is one above the adorned parametric, so the adorner draws on top. For
                ' example, adorned order 3 gives 4. At Integer.MaxValue the +1 would overflow, so
                ' the two share that value. Values assigned to DrawOrder are ignored.
                Return AdorningADP.DrawOrder + 1
            Else
                Return AdorningADP.DrawOrder
            End If
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

#End Region

    Public Shadows Function Clone() As AADPAdorner
        ''Define a return variable.
        Dim oReturn As AADPAdorner
        ''Clone this object (still needs to be copied)
        oReturn = CType(GetClonedInstance(), AADPAdorner)  ''Gets an instance of type AADPAdorner
        ' If GetClonedInstance returns something that is not an AADPAdorner, the CType above
        ' throws instead of reaching this check.
        If Not IsNothing(oReturn) Then
            ''Copy its properties.
            oReturn.CopyFromExisting(Me)   'This copies from the Adorner down the type chain.

        End If
        Return oReturn
    End Function

End Class
