' Helpers for the partial Pricing class that read a Window's configuration (its product type,
' glass collection, question groups, answers and dimensions) and turn it into the glass height,
' shape, quantity, type, energy and strength values, plus a slider jamb depth. Most helpers route
' by product type: sliding units read the sidelite panel group, and the door family reads the door
' panel group. The height and shape helpers also give casement units their own branch, which reads
' the window's glass collection. Each helper depends only on the Window passed in and shares no
' state with the others, so they can be called in any order. ApplyProfitMargin is the one public
' member and works on plain numbers only.
#Region " Imports "

Imports WeltaRia.Instance
Imports WeltaRia.Environment
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia
#End Region

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing


#Region " Constants "
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Returns 0 when no branch finds a value. The product-type branch runs first, and the series
    ''' 20 block after it can overwrite that result. Example: "30 x 53 1/4 Round Top" loses " Round
    ''' Top", splits to "53 1/4", and gives 53 + 1/4 = 53.25.
    ''' </summary>
    Private Function GetGlassHeight(ByVal ow As Window) As Single

        'a standard size answer needs its answer.backendname parsed
        '  into width and height portions; a custom size uses the custom height question.
        Dim mygh As Single = 0
        If ow.ProductType = ProductTypes.Casement Then
            If Not ow Is Nothing Then
                If Not ow.glass Is Nothing AndAlso ow.glass.Count > 0 Then
                    ' Every glass with a positive height overwrites the previous one, so the last
                    ' such glass wins; heights 20, 0, 35 give 35.
                    For intglass As Integer = 0 To ow.glass.Count - 1
                        If Not ow.glass(intglass) Is Nothing AndAlso ow.glass(intglass).Height > 0 Then
                            mygh = ow.glass(intglass).Height
                        End If
                    Next
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.Sliding Then
            ' The "Operation / Venting" answer decides whether a sliding unit's height comes from
            ' its glass collection (direct set) or from the sidelite panel's glass size answer.
            If Not ow.QuestionGroups("Unit Type") Is Nothing Then
                Dim qOperation As Question = ow.QuestionGroups("Unit Type").Questions("Operation / Venting")
                If Not ow.QuestionGroups("Unit Type").Questions("Operation / Venting") Is Nothing Then
                    ' Only this exact backend name takes the glass-collection path. Every other
                    ' answer parses the sidelite glass size.
                    If qOperation.CurrentAnswerBackendName = "Direct Set Sidelite" Then 'should be direct set
                        If Not ow Is Nothing Then
                            If Not ow.glass Is Nothing AndAlso ow.glass.Count > 0 Then
                                For intglass As Integer = 0 To ow.glass.Count - 1
                                    If Not ow.glass(intglass) Is Nothing AndAlso ow.glass(intglass).Height > 0 Then
                                        mygh = ow.glass(intglass).Height
                                    End If
                                Next
                            End If
                        End If
                    Else
                        Dim qg As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
                        If Not qg Is Nothing Then
                            Dim qGlassSize As Question = qg.Questions(qSIDELITEGLASSSIZE)
                            If Not qGlassSize Is Nothing Then
                                Dim glassSizeAnswerBackendName As String = qGlassSize.CurrentAnswerBackendName
                                ' The arch variants are stripped before the bare " Right" and "
                                ' Left", so each longer suffix is removed whole and does not leave
                                ' a stray " Arch". The If turns a missing answer into an empty
                                ' string, so Replace always has text to work on.
                                glassSizeAnswerBackendName = If(glassSizeAnswerBackendName, "").Replace(" Round Top", "").Replace(" With Top Flower", "").Replace(" Left Arch", "").Replace(" Left/Right Arch", "").Replace(" Right Arch", "").Replace(" Right", "").Replace(" Left", "").Replace(" Left/Right", "").Replace(" - OVAL", "")
                                ' " Half moon triple glazed" and " Half Moon Beveled" come before
                                ' " Half Moon" for the same whole-suffix reason. Only this
                                ' sidelite list also removes " Extended Arch".
                                glassSizeAnswerBackendName = If(glassSizeAnswerBackendName, "").Replace(" Half moon triple glazed", "").Replace(" Half Moon Beveled", "").Replace(" Half Moon", "").Replace(" Camber Top", "").Replace(" Scroll Top", "").Replace(" Extended Arch", "")
                                If Not glassSizeAnswerBackendName Is Nothing Then
                                    'this should be in the format of x y z / d 
                                    If glassSizeAnswerBackendName.Contains(" x ") Then
                                        ' Element 0 is the width side and element 1 is everything
                                        ' after the first " x ", which is treated as the height.
                                        Dim glassHeightRaw() As String = Split(glassSizeAnswerBackendName, " x ")
                                        Dim glassHeight() As String = Split(glassHeightRaw(1).Trim(), " ")
                                        'if we have a simple height of 53-1/4 then it will be x  53 1/4
                                        'if we have a custom size we need to return from the backendname the z 
                                        If UBound(glassHeight) = 0 Then
                                            ' A single token is a whole height: "30 x 48" gives
                                            ' 48. Val reads only the leading number, so a token
                                            ' that starts with no digits yields 0.
                                            mygh = CSng(Val(glassHeight(0)))
                                        End If
                                        If UBound(glassHeight) > 0 Then

                                            ' The second token is read as a fraction and added to
                                            ' the whole part: "1/4" gives 1 / 4 = 0.25, so "53
                                            ' 1/4" becomes 53.25.
                                            Dim splitHeight() As String = Split(glassHeight(1).Trim(), "/")
                                            Dim heightNumerator As String = splitHeight(0)
                                            Dim heightDenominator As String = splitHeight(1)
                                            mygh = CSng(Val(glassHeight(0)) + Val(heightNumerator) / Val(heightDenominator))
                                        End If
                                    ElseIf glassSizeAnswerBackendName.Contains("Custom") Then
                                        'we have a custom question height
                                        Dim qCustomHeight As Question = qg.Questions("Sidelite Custom Glass Height")
                                        ' A size with neither " x " nor "Custom" in it leaves the
                                        ' height at 0.
                                        If Not qCustomHeight Is Nothing Then
                                            mygh = qCustomHeight.CurrentFloatValue
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.Door Or ow.ProductType = ProductTypes.Dutch Or ow.ProductType = ProductTypes.PatioDoor Or ow.ProductType = ProductTypes.FrenchDoor Or ow.ProductType = ProductTypes.ThinLiteDoor Or ow.ProductType = ProductTypes.BoulevardDoor Then
            ' All six door-family types share the door panel group. They are parsed the same way
            ' as the sidelite, but with their own custom height question and without stripping "
            ' Extended Arch".
            Dim qg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not qg Is Nothing Then
                'glass consumption units panel height and panel width question no 988
                Dim qGlassSize As Question = qg.Questions(qDOORPANELGLASSSIZE)
                If Not qGlassSize Is Nothing Then
                    Dim myGlassHeight As String = qGlassSize.CurrentAnswerBackendName
                    If Not myGlassHeight Is Nothing Then
                        ' The suffixes are removed in the same order as in the sidelite branch, so
                        ' longer names go before the shorter ones they contain.
                        myGlassHeight = Replace(myGlassHeight, " Round Top", "")
                        myGlassHeight = Replace(myGlassHeight, " With Top Flower", "")
                        myGlassHeight = Replace(myGlassHeight, " Left Arch", "")
                        myGlassHeight = Replace(myGlassHeight, " Left/Right Arch", "")
                        myGlassHeight = Replace(myGlassHeight, " Right Arch", "")
                        myGlassHeight = Replace(myGlassHeight, " Right", "")
                        myGlassHeight = Replace(myGlassHeight, " Left", "")
                        myGlassHeight = Replace(myGlassHeight, " Left/Right", "")
                        myGlassHeight = Replace(myGlassHeight, " - OVAL", "")
                        myGlassHeight = Replace(myGlassHeight, " Half moon triple glazed", "")
                        myGlassHeight = Replace(myGlassHeight, " Half Moon Beveled", "")
                        myGlassHeight = Replace(myGlassHeight, " Half Moon", "")
                        myGlassHeight = Replace(myGlassHeight, " Camber Top", "")
                        myGlassHeight = Replace(myGlassHeight, " Scroll Top", "")
                        'this should be in the format of x y z / d 
                        If myGlassHeight.Contains(" x ") Then
                            Dim glassHeightRaw() As String = Split(myGlassHeight, " x ")
                            Dim glassHeight() As String = Split(glassHeightRaw(1).Trim(), " ")
                            'if we have a simple height of 53-1/4 then it will be x  53 1/4
                            'if we have a custom size we need to return from the backendname the z 
                            If UBound(glassHeight) = 0 Then
                                mygh = CSng(Val(glassHeight(0)))
                            End If
                            If UBound(glassHeight) > 0 Then

                                ' Same fraction rule as the sidelite branch: "36 x 22 3/8" gives
                                ' 22 + 3/8 = 22.375.
                                Dim splitHeight() As String = Split(glassHeight(1).Trim, "/")
                                Dim heightNumerator As String = splitHeight(0)
                                Dim heightDenominator As String = splitHeight(1)
                                mygh = CSng(Val(glassHeight(0)) + Val(heightNumerator) / Val(heightDenominator))
                            End If
                        ElseIf myGlassHeight.Contains("Custom") Then
                            'we have a custom question height
                            Dim qCustomHeight As Question = qg.Questions("Custom Door Glass Height")
                            ' The custom door height comes from a separate float question, not
                            ' from the backend name.
                            If Not qCustomHeight Is Nothing Then
                                mygh = qCustomHeight.CurrentFloatValue
                            End If
                        End If
                    End If

                End If
            End If
        End If
        ' This block runs after the product-type branch whatever the type. For series 20 it
        ' replaces the earlier height whenever it finds one. A visible size answer that matches
        ' neither pattern leaves the earlier value in place.
        If ow.SeriesID = 20 Then
            Dim qg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not qg Is Nothing Then
                Dim qGlassSize As Question = qg.Questions(qDOORPANELGLASSSIZE)
                If Not qGlassSize Is Nothing Then
                    ' Visibility of the door glass size question selects the source: visible means
                    ' parse the answer, hidden means use the frame height.
                    If qGlassSize.Visible Then
                        Dim myGlassHeight As String = qGlassSize.CurrentAnswerBackendName
                        If Not myGlassHeight Is Nothing Then
                            myGlassHeight = Replace(myGlassHeight, " Round Top", "")
                            myGlassHeight = Replace(myGlassHeight, " With Top Flower", "")
                            myGlassHeight = Replace(myGlassHeight, " Left Arch", "")
                            myGlassHeight = Replace(myGlassHeight, " Left/Right Arch", "")
                            myGlassHeight = Replace(myGlassHeight, " Right Arch", "")
                            myGlassHeight = Replace(myGlassHeight, " Right", "")
                            myGlassHeight = Replace(myGlassHeight, " Left", "")
                            myGlassHeight = Replace(myGlassHeight, " Left/Right", "")
                            myGlassHeight = Replace(myGlassHeight, " - OVAL", "")
                            myGlassHeight = Replace(myGlassHeight, " Half moon triple glazed", "")
                            myGlassHeight = Replace(myGlassHeight, " Half Moon Beveled", "")
                            myGlassHeight = Replace(myGlassHeight, " Half Moon", "")
                            myGlassHeight = Replace(myGlassHeight, " Camber Top", "")
                            myGlassHeight = Replace(myGlassHeight, " Scroll Top", "")
                            'this should be in the format of x y z / d 
                            If myGlassHeight.Contains(" x ") Then
                                Dim glassHeightRaw() As String = Split(myGlassHeight, " x ")
                                Dim glassHeight() As String = Split(glassHeightRaw(1).Trim(), " ")
                                'if we have a simple height of 53-1/4 then it will be x  53 1/4
                                'if we have a custom size we need to return from the backendname the z 
                                If UBound(glassHeight) = 0 Then
                                    mygh = CSng(Val(glassHeight(0)))
                                End If
                                If UBound(glassHeight) > 0 Then

                                    Dim splitHeight() As String = Split(glassHeight(1).Trim, "/")
                                    Dim heightNumerator As String = splitHeight(0)
                                    Dim heightDenominator As String = splitHeight(1)
                                    mygh = CSng(Val(glassHeight(0)) + Val(heightNumerator) / Val(heightDenominator))
                                End If
                            ElseIf myGlassHeight.Contains("Custom") Then
                                'we have a custom question height
                                Dim qCustomHeight As Question = qg.Questions("Custom Door Glass Height")
                                If Not qCustomHeight Is Nothing Then
                                    mygh = qCustomHeight.CurrentFloatValue
                                End If
                            End If
                        End If
                    Else
                        ' With the size question hidden, the whole "Frame Height" dimension
                        ' becomes the glass height.
                        mygh = ow.Dimensions("Frame Height").Value
                    End If
                End If
            End If
        End If
        Return mygh

    End Function
    ''  Returns the glass shape registered in the system
    Private Function GetGlassShape(ByVal ow As Window) As String

        ' "Rectangle" is returned whenever no branch assigns a shape, for example for types
        ' outside the three branches or for sizes with no shape keyword.
        Dim strGlassShape As String = "Rectangle"
        If ow.ProductType = ProductTypes.Casement Then
            If Not ow Is Nothing Then
                If Not ow.glass Is Nothing AndAlso ow.glass.Count > 0 Then
                    For intglass As Integer = 0 To ow.glass.Count - 1
                        If Not ow.glass(intglass) Is Nothing Then
                            ' Each casement glass's GlassShape name is looked up in the attributes
                            ' table. Because later glasses overwrite earlier ones, the last
                            ' non-null glass decides the result.
                            strGlassShape = ow.glass(intglass).GlassShape.ToString()
                            ' Single quotes are doubled so the shape name stays inside the SQL
                            ' string literal. The query maps attr1 to attr2 within group 402.
                            Dim mySQL As String = "select attr2 from attributes where groupID = 402 and  attr1 = '" & strGlassShape.Replace("'", "''") & "'"
                            Dim myShape As String = strGlassShape
                            ' Any failure in the lookup is swallowed. The raw GlassShape name,
                            ' already stored in strGlassShape, is then returned.
                            Try
                                Dim ds As DataTable = Nothing
                                Call FillAttributeDataset(mySQL, ds)
                                ' If no table comes back or it has no rows, the raw name stays. If
                                ' there are several rows, the last row's attr2 wins.
                                If ds IsNot Nothing Then
                                    Dim dr As DataRow
                                    For Each dr In ds.Rows
                                        myShape = dr(0).ToString
                                        strGlassShape = myShape
                                    Next
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    Next
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.Sliding Then
            If Not ow.QuestionGroups("Unit Type") Is Nothing Then
                Dim qOperation As Question = ow.QuestionGroups("Unit Type").Questions("Operation / Venting")
                If Not ow.QuestionGroups("Unit Type").Questions("Operation / Venting") Is Nothing Then
                    ' A direct-set sliding unit is always a rectangle, whatever its glass size
                    ' answer says.
                    If qOperation.CurrentAnswerBackendName = "Direct Set Sidelite" Then 'should be direct set
                        strGlassShape = "Rectangle"
                    Else
                    Dim qg As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
                    If Not qg Is Nothing Then
                        Dim qGlassSize As Question = qg.Questions(qSIDELITEGLASSSIZE)
                        If Not qGlassSize Is Nothing Then
                            ' Upper-casing makes the keyword tests below ignore case. A missing
                            ' answer becomes an empty string, which matches no keyword and keeps
                            ' "Rectangle".
                            Dim glassSizeAnswerBackendName As String = If(qGlassSize.CurrentAnswerBackendName, "").ToUpper()
                            If Not glassSizeAnswerBackendName Is Nothing Then
                                ' The first matching keyword wins, in this order: ROUND TOP, OVAL,
                                ' HALF MOON, CAMBER TOP, ARCH. So "Left Arch" and "Extended Arch"
                                ' both map to the quarter eyebrow, and "Scroll Top" matches
                                ' nothing and stays a rectangle.
                                If glassSizeAnswerBackendName.Contains("ROUND TOP") Then
                                    strGlassShape = "Extended Half Round"
                                ElseIf glassSizeAnswerBackendName.Contains("OVAL") Then
                                    strGlassShape = "Ellipse"
                                ElseIf glassSizeAnswerBackendName.Contains("HALF MOON") Then
                                    strGlassShape = "Half Round"
                                ElseIf glassSizeAnswerBackendName.Contains("CAMBER TOP") Then
                                    strGlassShape = "Extended Eyebrow"
                                ElseIf glassSizeAnswerBackendName.Contains("ARCH") Then
                                    strGlassShape = "Extended Quarter Eyebrow"
                                End If
                            End If
                        End If
                    End If
                    End If
                End If
            End If


        ElseIf ow.ProductType = ProductTypes.Door Or ow.ProductType = ProductTypes.Dutch Or ow.ProductType = ProductTypes.PatioDoor Or ow.ProductType = ProductTypes.FrenchDoor Or ow.ProductType = ProductTypes.ThinLiteDoor Or ow.ProductType = ProductTypes.BoulevardDoor Then
            ' Door-family shapes use the same keyword order and mapping as sidelites. The door
            ' panel glass size answer is the source.
            Dim qg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not qg Is Nothing Then
                'glass consumption units panel height and panel width question no 988
                Dim qGlassSize As Question = qg.Questions(qDOORPANELGLASSSIZE)
                If Not qGlassSize Is Nothing Then
                    Dim glassSizeAnswerBackendName As String = If(qGlassSize.CurrentAnswerBackendName, "").ToUpper()
                    If Not glassSizeAnswerBackendName Is Nothing Then
                        If Not glassSizeAnswerBackendName Is Nothing Then
                            If glassSizeAnswerBackendName.Contains("ROUND TOP") Then
                                strGlassShape = "Extended Half Round"
                            ElseIf glassSizeAnswerBackendName.Contains("OVAL") Then
                                strGlassShape = "Ellipse"
                            ElseIf glassSizeAnswerBackendName.Contains("HALF MOON") Then
                                strGlassShape = "Half Round"
                            ElseIf glassSizeAnswerBackendName.Contains("CAMBER TOP") Then
                                strGlassShape = "Extended Eyebrow"
                            ElseIf glassSizeAnswerBackendName.Contains("ARCH") Then
                                strGlassShape = "Extended Quarter Eyebrow"
                            End If
                        End If
                    End If
                End If
            End If

        End If

        Return strGlassShape
    End Function

    Private Function GetGlassQTY(ByVal ow As Window) As Single
        ' A quantity of 1 is returned when the panel group or its quantity question is absent.
        Dim glQty As Single = 1
        ' Sliding units read the sidelite quantity. Every other product type, casement included,
        ' reads the door panel's "Glass Quantity".
        If ow.ProductType = ProductTypes.Sliding Then
            Dim qg As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Sidelite Glass Quantity")
                If Not q Is Nothing Then
                    glQty = q.CurrentAnswer.FloatValue
                End If
            End If
        Else
            Dim qg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Glass Quantity")
                If Not q Is Nothing Then
                    glQty = q.CurrentAnswer.FloatValue
                End If
            End If
        End If
        Return glQty
    End Function

    Private Function GetGlassType(ByVal ow As Window) As String
        ' An empty string is returned when the group or question is missing.
        Dim strGlassType As String = ""
        ' Same routing as the quantity helper: sidelite glazing type for sliding units, door panel
        ' glazing type for everything else.
        If ow.ProductType = ProductTypes.Sliding Then
            Dim qg As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Sidelite Standard Glazing Type")
                If Not q Is Nothing Then
                    strGlassType = q.CurrentAnswer.BackendName
                End If
            End If
        Else
            Dim qg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Standard Glazing Type")
                If Not q Is Nothing Then
                    strGlassType = q.CurrentAnswer.BackendName
                End If
            End If
        End If

        Return strGlassType
    End Function

    ''' <summary>
    ''' Takes the first positive value from a fallback chain: the jamb depth answer, then "Other
    ''' Jamb Extension Width", then "Custom Jamb Overall Width". Example: a jamb depth of 0 and an
    ''' extension width of 6.5 return 6.5.
    ''' </summary>
    Private Function GetSliderOverallJambDepth(ByVal oW As Window) As Single
        ' 99 is returned when the frame group, the jamb depth question or its answer is missing,
        ' or when none of the three values is positive.
        Dim douglasfirjamblength As Single = 99
        'to account for a change in the database, we may have  attribute.backendname expressed as value and on the other answer.displaytext expressed as value
        If Not oW.QuestionGroups(qgFRAME) Is Nothing AndAlso Not oW.QuestionGroups(qgFRAME).Questions(qFRAMEJAMBDEPTH) Is Nothing AndAlso Not oW.QuestionGroups(qgFRAME).Questions(qFRAMEJAMBDEPTH).CurrentAnswer Is Nothing Then
            ' The other two questions are consulted only when the jamb depth answer is not
            ' positive; a positive depth ends the chain here.
            If oW.QuestionGroups("Frame").Questions(qFRAMEJAMBDEPTH).CurrentAnswer.FloatValue > 0 Then
                douglasfirjamblength = oW.QuestionGroups("Frame").Questions(qFRAMEJAMBDEPTH).CurrentAnswer.FloatValue
            ElseIf Not oW.QuestionGroups("Frame").Questions("Other Jamb Extension Width") Is Nothing AndAlso Not oW.QuestionGroups("Frame").Questions("Other Jamb Extension Width").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups("Frame").Questions("Other Jamb Extension Width").CurrentAnswer.FloatValue > 0 Then
                    douglasfirjamblength = oW.QuestionGroups("Frame").Questions("Other Jamb Extension Width").CurrentAnswer.FloatValue
                ElseIf Not oW.QuestionGroups("Frame").Questions("Custom Jamb Overall Width") Is Nothing AndAlso oW.QuestionGroups("Frame").Questions("Custom Jamb Overall Width").CurrentFloatValue > 0 Then
                    douglasfirjamblength = oW.QuestionGroups("Frame").Questions("Custom Jamb Overall Width").CurrentFloatValue
                End If
            End If
        End If
        Return douglasfirjamblength
    End Function
    ''Quick ref: 
    ''returned value for cost of 9.62 is 9.62/.635 = 15 lf.
    ''so return value should be "15"
    ''13.25/.635= 20.8314   = 21
    Public Function ApplyProfitMargin(ByVal CostValue As Single, Optional ByVal MiscCosts As Single = 0, Optional ByVal ProfitMargin As Single = 40) As Single  'the default profit margin percentage is 40%

        'Applies a profit margin to the sent-in costValue, and returns the result:
        'Costs + profit margin 
        Dim costWithProfit As Single

        ' The margin is taken as a share of the selling price, so cost is divided by (1 - margin).
        ' For a cost of 10, misc of 2 and a margin of 40: 12 / 0.6 = 20. A margin of 100 divides
        ' by zero, which for Single gives infinity, not an exception.
        costWithProfit = (CostValue + MiscCosts) / (1 - (ProfitMargin / 100))

        ' The priced value is divided by 0.635 and rounded to a whole number, with halves rounded
        ' away from zero, so 20.5 becomes 21 rather than banker's 20. Continuing the example, 20 /
        ' 0.635 = 31.496, which rounds to 31. Assigning to the function name sets the return
        ' value.
        ApplyProfitMargin = CSng(Math.Round((costWithProfit / 0.635F), 0, MidpointRounding.AwayFromZero))

    End Function

#End Region

    Private Function GetGlassEnergy(ByVal ow As Window) As String
        ' An empty string is returned when the panel group or the energetic glass question is
        ' absent.
        Dim te As String = ""
        ' Sliding units read the sidelite energetic glass answer, and every other type reads the
        ' door panel's. The backend name is returned as stored.
        If ow.ProductType = ProductTypes.Sliding Then
            Dim qg As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Sidelite Energetic Glass")
                If Not q Is Nothing Then
                    te = q.CurrentAnswer.BackendName
                End If
            End If
        Else
            Dim qg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Energetic Glass")
                If Not q Is Nothing Then
                    te = q.CurrentAnswer.BackendName
                End If
            End If
        End If
        Return te
    End Function
    Private Function GetGlassStrength(ByVal ow As Window) As String
        ' An empty string is returned when the group, the question or its current answer is
        ' missing.
        Dim te As String = ""
        If ow.ProductType = ProductTypes.Sliding Then
            Dim qg As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Sidelite Standard Glass Strength")
                ' Unlike the type and energy helpers, this one also checks that an answer is
                ' selected before reading its backend name.
                If Not q Is Nothing AndAlso Not q.CurrentAnswer Is Nothing Then
                    te = q.CurrentAnswer.BackendName
                End If
            End If
        Else
            Dim qg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions("Standard Glass Strength")
                ' The door-side strength uses the same guard, so an unanswered question falls back
                ' to the empty string.
                If Not q Is Nothing AndAlso Not q.CurrentAnswer Is Nothing Then
                    te = q.CurrentAnswer.BackendName
                End If
            End If
        End If

        Return te
    End Function


End Class
