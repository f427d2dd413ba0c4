Imports WeltaRia
Imports WeltaRia.Data
Imports Xunit

''' <summary>Price book 9's base prices and charges in PK 235 (166's GeneratedScript_Pricing) as the configurator asks
''' for them: the unit's price mods after pricing its common.</summary>
Partial Public Class PricingTests
    ' The price mod of that name that pricing leaves on a unit of that series, product type and frame size whose
    ' questions (group, question, answer) are answered and shown; Nothing where no rule set it.
    Private Shared Function PriceMod(pricing As Object, name As String, series As Integer, productType As ProductTypes, width As Single,
                                      height As Single, ParamArray answers As String()()) As String
        Dim common As New VSACommon()
        Dim unit As New Window()
        unit.SubUnitType = SubUnitTypes.NotSpecified
        unit.SeriesID = series
        unit.ProductType = productType
        For Each d In {("Width", MeasurementTypes.Width, width), ("Frame Width", MeasurementTypes.Width, width),
                       ("Height", MeasurementTypes.Height, height), ("Frame Height", MeasurementTypes.Height, height)}
            unit.Dimensions.Add(New Dimension(d.Item1, d.Item2, QuestionTypes.FreeNumeric) With {.BackendName = d.Item1, .Value = d.Item3})
        Next
        Dim groups As New Dictionary(Of String, QuestionGroup)
        For Each a In answers
            If Not groups.ContainsKey(a(0)) Then groups.Add(a(0), New QuestionGroup() With {.BackendName = a(0)})
            Dim group = groups(a(0))
            Dim question As New Question() With {.BackendName = a(1), .DisplayName = a(1), .Visible = True,
                                                 .QuestionType = QuestionTypes.MultiChoiceText}
            question.Answers.Add(New Answer(a(2)) With {.BackendName = a(2), .DisplayName = a(2), .StringValue = a(2), .Visible = True})
            question.CurrentAnswer = question.Answers(a(2))
            group.Questions.Add(question)
        Next
        For Each group In groups.Values
            unit.QuestionGroups.Add(group)
        Next
        Dim ws As New Windowset()
        ws.Windows.Add(unit)
        common.Windows.Add(unit)
        common.WindowSets.Add(ws)
        pricing.Pricing(common)
        For Each m In common.PricingModifiers
            If m.Name = name Then Return m.Value
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub TripleSlidingDoorCenterPanel_IsPricedFromTheWidthBandItsFrameWidthFallsIn()
        WithPricing(Sub(pricing)
                        Dim door = Function(width As Single) PriceMod(pricing, "Base Price", 6, ProductTypes.TripleSlidingDoor, width, 80,
                                                                        {"Unit Type", "Product Branding", "Omega"},
                                                                        {"Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Right"},
                                                                        {"Frame", "Base Jamb Depth", "5 1/2"""})
                        ' the band's price for a 5 1/2" jamb plus 88 (as for every Omega or Nuance unit): above 90 1/8
                        ' up to 106 5/8 the second band's alone
                        Assert.Equal("5429", door(104))
                        ' above 106 5/8 up to 126 1/8 the third band's
                        Assert.Equal("6287", door(124))
                    End Sub)
    End Sub

    <Fact>
    Public Sub DoubleHungWindow_IsPricedFromTheHeightBandItsFrameHeightFallsIn()
        WithPricing(Sub(pricing)
                        Dim window = Function(height As Single) PriceMod(pricing, "Base Price", 4, ProductTypes.Window_HungDouble, 96, height,
                                                                           {"Unit Type", "Operating Panel (Exterior View)", "Left & Right Operating Panels"},
                                                                           {"Frame", "Base Jamb Depth", "5 1/2"""})
                        ' the second width band's price for a 5 1/2" jamb: up to 81 3/16 high the lower height band's
                        Assert.Equal("4650", window(60))
                        ' above it the taller one's
                        Assert.Equal("7237", window(90))
                    End Sub)
    End Sub

    <Fact>
    Public Sub RoundTopDoor_IsChargedItsColourByItsFrameWidth()
        WithPricing(Sub(pricing)
                        Dim door = Function(width As Single) PriceMod(pricing, "Color Options", 4, ProductTypes.PB_9, width, 80,
                                                                       {"Garden", "Door Model", "Round Top"},
                                                                       {"Base Color", "Base Color", "Tan"})
                        ' Tan up to 70 3/8 wide, and above it up to 104 3/16
                        Assert.Equal("809", door(60))
                        Assert.Equal("1213", door(90))
                    End Sub)
    End Sub

    <Fact>
    Public Sub TripleSlidingDoorSidePanels_InTheWidestBand_ArePricedByTheirJambDepth()
        WithPricing(Sub(pricing)
                        Dim door = Function(height As Single, jamb As String) PriceMod(pricing, "Base Price", 5, ProductTypes.TripleSlidingDoor, 130, height,
                                                                                        {"Unit Type", "Product Branding", "Nuance"},
                                                                                        {"Unit Type", "Operating Panel (Exterior View)", "Left & Right Operating Panels"},
                                                                                        {"Frame", "Base Jamb Depth", jamb})
                        ' the band's price plus 88 (as for every Omega or Nuance unit): the shallow jambs cost less, up
                        ' to 81 3/16 high and above
                        Assert.Equal("5728", door(80, "5 1/2"""))
                        Assert.Equal("5855", door(80, "6 5/8"""))
                        Assert.Equal("9437", door(90, "5 1/2"""))
                        Assert.Equal("9565", door(90, "6 5/8"""))
                    End Sub)
    End Sub

    <Fact>
    Public Sub CenterPanelUnit_IsPricedByTheWidthBandItFallsIn()
        WithPricing(Sub(pricing)
                        Dim unit = Function(width As Single) PriceMod(pricing, "Base Price", 6, ProductTypes.PB9_FibExtDoubleHungLock, width, 80,
                                                                        {"Unit Type", "Product Branding", "Classic"},
                                                                        {"Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Left"},
                                                                        {"Frame", "Base Jamb Depth", "5 3/8"""})
                        ' the classic series adds 147 to its band's price: above 90.125 up to 106.625 wide 5341, then up to
                        ' 126.125 wide 6199
                        Assert.Equal("5488", unit(104))
                        Assert.Equal("6346", unit(124))
                    End Sub)
    End Sub
End Class
