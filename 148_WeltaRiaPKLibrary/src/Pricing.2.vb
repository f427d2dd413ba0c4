' Works out a glass width for a window unit from its frame width. CalcGlassWidth reads the "Frame
' Width" dimension through GetFrameDimension. It then subtracts a deduction chosen by product type
' and series and divides the remainder by a divisor set by the product type. A product type that
' matches no case leaves the deduction at 0 and the divisor at 1, so the frame width comes back
' unchanged. A series that matches no case keeps its product type's divisor but gets a zero
' deduction.
Partial Public Class Pricing
    Inherits GeneratedScript_Pricing


#Region "Helper functions"

    ''' <summary>
    ''' The result is (frame width − deduction) / divisor. For example, a single-leaf casement in
    ''' series 4 with a 40 frame width gives (40 − 6.625) / 2 = 16.6875.
    ''' </summary>
    Private Function CalcGlassWidth(unit As ParadigmPlus.AWindow) As Single
        Dim constantWidth As Single = 0
        Dim divideWidth As Integer = 1

        Dim totWidth As Single = 0

        ' If the dimension is absent, this is 0, and the result can go negative once a deduction
        ' applies.
        totWidth = GetFrameDimension(unit, "Frame Width")
        Dim oppHinge As String

        Select Case unit.ProductType
            Case ProductTypes.CasementSingleLeaf
                divideWidth = 2
                Select Case unit.SeriesID
                    Case Is = 4, 5 'A-794, D-794
                        constantWidth = 6.625
                    Case Is = 21, 22 'A-450, D-450
                        constantWidth = 6.5
                    Case Is = 2, 6, 19 'A-452, D-452, E-452
                        constantWidth = 11
                    Case Is = 23, 24 'A-453, D-453
                        constantWidth = 10.875
                    Case Is = 1 'A-1030
                        constantWidth = 7.375
                    Case Is = 18 'A-1080
                        constantWidth = 6.25

                End Select

            Case ProductTypes.DoublehungTwoPane
                divideWidth = 3
                Select Case unit.SeriesID
                    Case Is = 4, 5 'A-794, D-794
                        constantWidth = 8.5625
                    Case Is = 21, 22 'A-450, D-450
                        constantWidth = 8.4375
                    Case Is = 2, 6, 19 'A-452, D-452, E-452
                        constantWidth = 13.5625
                    Case Is = 23, 24 'A-453, D-453
                        constantWidth = 13.4375
                    Case Is = 1 'A-1030
                        ' This is an exact Single comparison. At this one frame width, series 1
                        ' skips the formula: the divisor is 1 and the deduction is 0, so the
                        ' function returns the fixed 26.
                        If totWidth = 91.625 Then
                            divideWidth = 1
                            constantWidth = 0
                            totWidth = 26
                        Else
                            constantWidth = 8.125
                        End If
                    Case Is = 18 'A-1080
                        constantWidth = 6.9375
                End Select

                oppHinge = CSSharedFunctions.GetAnswerBackendName(unit, "Unit Type", "Operating Panel (Exterior View)")
                ' The comparison ignores case. A center operating panel adds a further deduction
                ' on top of the series value. Series 1 and 18 get none.
                If oppHinge.ToUpper.Contains("CENTER") Then
                    Select Case unit.SeriesID
                        Case Is = 4, 5
                            constantWidth += 1.4375
                        Case Is = 21, 22
                            constantWidth += 1.375
                        Case Is = 2, 6, 19, 23, 24
                            constantWidth += 4
                    End Select
                End If
            Case ProductTypes.SlidingWindow
                ' For example, series 2 with a 100 frame width gives (100 − 19.4375) / 4 =
                ' 20.140625.
                divideWidth = 4
                Select Case unit.SeriesID
                    Case Is = 4, 5 'A-794, D-794
                        constantWidth = 10.6875
                    Case Is = 21, 22 'A-450, D-450
                        constantWidth = 10.6875
                    Case Is = 2, 6, 19 'A-452, D-452, E-452
                        constantWidth = 19.4375
                    Case Is = 18  'A-1080
                        constantWidth = 11
                    Case Is = 23, 24 'A-453, D-453
                        constantWidth = 19.3125
                    Case Is = 1 'A-1030
                        constantWidth = 12.4375
                End Select
            Case ProductTypes.IndividualFixed
                divideWidth = 1
                constantWidth = 3
        End Select
        Return ((totWidth - constantWidth) / divideWidth)
    End Function


    ''' <summary>
    ''' Returns the named dimension's value, or 0 when the unit has no dimension by that name.
    ''' </summary>
    Private Function GetFrameDimension(ByVal ow As Window, ByVal dimensionName As String) As Single

        Dim result As Single = 0

        If Not ow.Dimensions(dimensionName) Is Nothing Then
            result = ow.Dimensions(dimensionName).Value
        End If

        Return result

    End Function


#End Region 'Helper functions 

End Class
