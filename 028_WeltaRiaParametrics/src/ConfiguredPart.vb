' Builds the drawing layers for a configurable part from values held in the inherited m_AL
' collection and places render primes inside a LayerContainer. DrawMeLayers is the entry point. It
' empties the caller's list, reads the part attributes with defaults, and adds one container
' holding a single text prime. Private helpers build closed rectangular regions, sash outlines,
' labels and dimension lines. dec2frac turns a decimal length into a whole-plus-fraction string
' for those dimensions. The layer list is shared with the caller by reference, so results flow
' back through it rather than through the return value.
Imports System.Data.SqlClient
Imports ZALDETIA.Services
Imports ZALDETIA.DataServices
Imports System.IO
Imports System.Drawing
''' <summary>
''' All part attributes are looked up in m_AL by display names such as "Part Length", and drawing is
''' done by overriding the parametric layer hook.
''' </summary>
Public Class ConfiguredPart
    Inherits WeltaRia.Parametric

    ''' <summary>
    ''' Chooses the outline DrawSash draws; Left and Right share one branch and give the same shape.
    ''' </summary>
    Private Enum SashTypeEnum
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
    End Enum

    ''' <summary>
    ''' The caller's list is cleared and then receives the new container, while the returned temp
    ''' list is a fresh ArrayList that nothing is added to, so callers must read oALLayers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        oALLayers.Clear()

        'ALL VARIABLES DELARATATIONS
        Dim temp As System.Collections.ArrayList = New System.Collections.ArrayList()
        Dim oLCIntShape As Controls.RenderControl.Primes.LayerContainer
        Dim strImagePath As String = ""
        Dim strKey As String = ""
        Dim PartCode As String = ""
        Dim length As Double = 0
        Dim height As Double = 0

        'Part Code
        If Not m_AL.Item("Part Code") Is Nothing Then
            PartCode = Me.m_AL.Item("Part Code").sB
        End If

        'Part length
        If Not m_AL.Item("Part Length") Is Nothing Then
            length = Me.m_AL.Item("Part Length").f
        End If

        'Part Category
        If Not m_AL.Item("Part Category") Is Nothing Then
            strKey = Me.m_AL.Item("Part Category").sB.ToUpper
        End If

        'Image Path
        If Not m_AL.Item("Image Path") Is Nothing Then
            strImagePath = Me.m_AL.Item("Image Path").sB
        End If

        'if the Part Length is not set then make it 60 inch (5 foot)
        If length = 0 Then length = 60

        'We holding them all variable by standard, for the next version
        'We will make it a diminsion
        height = 5
        '--------------------------------------------------Draw Parametric Shape---------------------------------------------------------
        'Draw Primes.

        oLCIntShape = New Controls.RenderControl.Primes.LayerContainer("Outside Of Part")


        'Declare Common Name for Square Part 
        length = 100
        ' Both values are set here regardless of what was read or defaulted from m_AL above.
        height = 100

        ' Uses the sized text overload: a single space at size 150 spanning (10,20) to (50,70).
        AddText(10, 20, 50, 70, " ", 150, oLCIntShape)

        'Add Layer To Layers Collection
        oALLayers.Add(oLCIntShape)
        '--------------------------------------------------------------------------------------------------------------------------------
        Return temp
    End Function

    ''' <summary>
    ''' Copies the two endpoints into a LineSegment as given, with no ordering of start and end.
    ''' </summary>
    Private Function AddLineSegment(ByVal LSStartX As Single, ByVal LSStartY As Single, ByVal LSEndX As Single, ByVal LSEndY As Single) As LineSegment
        Dim NewLine As New LineSegment
        NewLine.StartX = LSStartX
        NewLine.StartY = LSStartY
        NewLine.EndX = LSEndX
        NewLine.EndY = LSEndY
        Return NewLine
    End Function

    Private Function DrawRectangleRegen(ByVal oFill As Controls.RenderControl.Primes.PrimeFill, ByVal RStartX As Single, ByVal RStartY As Single, ByVal RWidth As Single, ByVal RHeight As Single) As Controls.RenderControl.Primes.DrawRegion
        ' The four AddLine calls trace a closed loop that starts and ends at (RStartX, RStartY),
        ' each line beginning where the previous one ended; a negative width or height flips the
        ' loop rather than failing.
        Dim NewRectangleRegen As Controls.RenderControl.Primes.DrawRegion = New Controls.RenderControl.Primes.DrawRegion(oFill)
        'Creating the 4 sides
        NewRectangleRegen.AddLine(RStartX, RStartY, RStartX, RStartY + RHeight)                     'Left Line
        NewRectangleRegen.AddLine(RStartX, RStartY + RHeight, RStartX + RWidth, RStartY + RHeight)  'Top Line
        NewRectangleRegen.AddLine(RStartX + RWidth, RStartY + RHeight, RStartX + RWidth, RStartY)   'Right Line
        NewRectangleRegen.AddLine(RStartX + RWidth, RStartY, RStartX, RStartY)                      'Bottom Line
        Return NewRectangleRegen
    End Function

    Private Sub DrawSash(ByVal Width As Single, ByVal Height As Single, ByRef x As Controls.RenderControl.Primes.LayerContainer, ByVal Type As SashTypeEnum, ByVal partcode As String)
        Select Case Type
            Case SashTypeEnum.Bottom
                ' With Width 60 and Height 5, the middle bar runs from x 10 to 60 and the end
                ' blocks cover 5 to 10 and 60 to 65. The three pieces therefore span exactly Width
                ' from x 5, and the end blocks are 0.25 shorter than the bar.
                x.AddPrime(DrawRectangleRegen(0, 5 + Height, 5, Width - (2 * Height), Height))
                x.AddPrime(DrawRectangleRegen(0, 5, 5, Height, Height - 0.25))
                x.AddPrime(DrawRectangleRegen(0, 5 + Width - Height, 5, Height, Height - 0.25))
                ' The label sits at y 10 + Height, above the shapes, and the dimension line at y
                ' 2.5, below them.
                AddText(5, 10 + Height, 5 + Width, 10 + Height, partcode, x)            'Won't see it if it is before shape
                AddDimension(5, 2.5, 5 + Width, 2.5, Width, x)                          'Won't see it if it is before shape
            Case SashTypeEnum.Left, SashTypeEnum.Right
                ' Width serves as the vertical extent here, so the label goes at 10 + Width, above
                ' the rectangle.
                x.AddPrime(DrawRectangleRegen(0, 5, 5, Height, Width))
                AddText(5, 10 + Width, 5 + Height, 10 + Width, partcode, x)             'Won't see it if it is before shape
            Case SashTypeEnum.Top
                ' Same layout as Bottom but one unit higher, with y starting at 6 instead of 5.
                x.AddPrime(DrawRectangleRegen(0, 5 + Height, 6, Width - (2 * Height), Height))
                x.AddPrime(DrawRectangleRegen(0, 5, 6, Height, Height - 0.25))
                x.AddPrime(DrawRectangleRegen(0, 5 + Width - Height, 6, Height, Height - 0.25))
                AddText(5, 10 + Height, 5 + Width, 10 + Height, partcode, x)            'Won't see it if it is before shape
                AddDimension(5, 2.5, 5 + Width, 2.5, Width, x)                          'Won't see it if it is before shape
        End Select
    End Sub

    ''' <summary>
    ''' Fixed size 14; both overloads draw text as a DrawDimensionLine with zero offset, white
    ''' Arial, vertical orientation and the final flag False.
    ''' </summary>
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal PartCode As String, ByRef x As Controls.RenderControl.Primes.LayerContainer)
        x.AddPrime(New Controls.RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, PartCode, 14, Color.White, "Arial", 0, Controls.RenderControl.Primes.DimensionOrientation.Vertical, False))
    End Sub

    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Text As String, ByVal TextSize As Integer, ByRef x As Controls.RenderControl.Primes.LayerContainer)
        x.AddPrime(New Controls.RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, Text, TextSize, Color.White, "Arial", 0, Controls.RenderControl.Primes.DimensionOrientation.Vertical, False))
    End Sub

    Private Sub AddDimension(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Dimension As Double, ByRef x As Controls.RenderControl.Primes.LayerContainer)
        Dim strDim As String = ""
        ' Dimension is narrowed to Single for dec2frac and rounded to the nearest sixteenth, so
        ' 60.3 gives "60 5/16".
        strDim = dec2frac(Dimension, (1 / 16))
        ' Only a left-to-right horizontal line gets the Vertical orientation; right-to-left,
        ' sloped or vertical lines take the Horizontal branch.
        If StartX < EndX And StartY = EndY Then
            x.AddPrime(New Controls.RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0.05, strDim, 10, Color.Black, "Arial", 0, Controls.RenderControl.Primes.DimensionOrientation.Vertical, True))
        Else
            x.AddPrime(New Controls.RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0.05, strDim, 10, Color.Black, "Arial", 0, Controls.RenderControl.Primes.DimensionOrientation.Horizontal, True))
        End If

    End Sub

    Private Sub DrawHandle(ByVal Type As String, ByRef x As Controls.RenderControl.Primes.LayerContainer)

    End Sub

    Private Sub DrawTrack(ByVal Length As Single, ByRef x As Controls.RenderControl.Primes.LayerContainer)

    End Sub

    Private Sub DrawJamb(ByVal lenght As Single, ByRef x As Controls.RenderControl.Primes.LayerContainer)

    End Sub

    Private Sub DrawCapping(ByVal Type As String, ByVal Lenght As Single, ByRef x As Controls.RenderControl.Primes.LayerContainer)

    End Sub

    ''' <summary>
    ''' Any exception is swallowed, and the method then returns the still-empty strFrac.
    ''' </summary>
    Public Shared Function dec2frac(ByVal dec As Single, ByVal precision As Single) As String
        Dim strFrac As String = ""
        Try
            ' The sign is dropped, so -2.5 formats the same as 2.5.
            dec = Math.Abs(dec)
            'Round to the nearest precision
            dec = Math.Round(dec / precision, 0)
            dec *= precision

            'Retrieve whole number
            Dim whole As Single = Math.Floor(dec)

            'Derive decimal number
            Dim decimalnum As Single = (dec - whole)

            'Return whole number if possible
            If decimalnum = 0 Then
                ' Whole results carry no fraction part; for example 3.98 rounds to 64 sixteenths
                ' and returns "4".
                Return whole.ToString
            End If

            'Create fraction (fractional addition followed by simplify operations)
            Dim den As Integer = 0
            ' Counts decimal digits by shifting left until no fraction remains, so 0.3125 becomes
            ' 3125 after four passes and den is 4.
            Do Until (decimalnum Mod 1) = 0
                decimalnum *= 10
                den += 1
            Loop

            Dim t As Double = decimalnum
            Dim n As Double = 10 ^ den
            Dim hcf As Double = 0
            ' Trial-divides by every c up to n and keeps the last hit, which is the highest common
            ' factor; for 3125 and 10000 that is 625, giving 5/16. At c = 0 the Double Mod yields
            ' NaN, so the test is false and nothing is thrown.
            For c As Integer = 0 To n
                If (t Mod c) = 0 And (n Mod c) = 0 Then
                    hcf = c
                End If
            Next
            If hcf = 0 Then
                Return ""
            End If
            t /= hcf
            n /= hcf

            'Return Results
            If whole = 0 Then
                ' Values under one give only the fraction, so 0.5 returns "1/2".
                strFrac = t.ToString & "/" & n.ToString
            Else
                strFrac = whole.ToString & " " & t.ToString & "/" & n.ToString
            End If
        Catch ex As Exception
            'ignore

        End Try

        Return strFrac
    End Function

End Class
