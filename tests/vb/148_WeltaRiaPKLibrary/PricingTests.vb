Imports System.Data.SQLite
Imports System.IO
Imports WeltaRia
Imports WeltaRia.Data
Imports Xunit

''' <summary>The pricing library (PK 235, the chain 103 -> 166 -> 148) as the configurator reaches it: its class factory
''' (TelvoTia) creates WeltaRia.PKLibrary.Pricing from library\PK235.dll and hands it the configurator's data layer over
''' a product database; it prices the windows of a common by the quote's price book, and a window from its dimensional
''' price table (what 150's Library asks it for).</summary>
Public Class PricingTests
    ' bin\ at the checkout's root, beside the programs: TelvoTia reads library\PK<id>.dll from there.
    Private Shared Function PKFolder() As String
        Dim folder = New DirectoryInfo(Path.GetDirectoryName(GetType(PricingTests).Assembly.Location))
        While folder IsNot Nothing AndAlso Not File.Exists(Path.Combine(folder.FullName, "bin", "library", "PK235.dll"))
            folder = folder.Parent
        End While
        Return Path.Combine(folder.FullName, "bin")
    End Function

    ''' <summary>Runs the test with PK 235's Pricing on the data layer over a product database: price book 9, and the
    ''' entry door's price table, 36 or 48 wide by 80 or 96 high.</summary>
    Private Shared Sub WithPricing(test As Action(Of Object))
        Static resolver As New WindowAndDoorConfiguratorAssemblyResolver(PKFolder(), New List(Of String) From {"library"})
        Dim folder = Path.Combine(Path.GetTempPath(), "pk235-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim db = Path.Combine(folder, "ParadigmPlus.db3")
        Using conn As New SQLiteConnection("Data Source=" & db)
            conn.Open()
            For Each statement In {"CREATE TABLE DBSchema (SchemaVersion int)", "INSERT INTO DBSchema VALUES (8)",
                                   "CREATE TABLE PriceBooks (ID int, Name text)", "INSERT INTO PriceBooks VALUES (9, 'Aluminum')",
                                   "CREATE TABLE dimpricing (pricecode text, groupid int, width real, height real, price real, pricebook int, effectivedate datetime)",
                                   "INSERT INTO dimpricing VALUES ('Entry Door', 0, 36, 80, 1250, 9, NULL)",
                                   "INSERT INTO dimpricing VALUES ('Entry Door', 0, 36, 96, 1410, 9, NULL)",
                                   "INSERT INTO dimpricing VALUES ('Entry Door', 0, 48, 80, 1525, 9, NULL)",
                                   "INSERT INTO dimpricing VALUES ('Entry Door', 0, 48, 96, 1690, 9, NULL)"}
                Using cmd As New SQLiteCommand(statement, conn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim da As New LocalDataAccess()
        Try
            da.WorkingPath = folder
            da.Initialize(db, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, PKDataMethods.DBDriven,
                          New ParadigmPlusAppConfig(CStr(Nothing)), -1, New Hashtable(), Date.Today, Date.Today, False, Nothing, Nothing, 0,
                          ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial,
                          "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Date.Today, Nothing, Nothing, Nothing,
                          ZALDETIA.CommonLibrary.WebConfiguratorContext.None)
            Dim factory As New TelvoTia()
            factory.Initialize(False, Nothing, PKFolder(), Nothing, PKFolder(), Nothing, CompiledPKDLLTypes.VBNET, Nothing,
                               Nothing, -1, False, False, Nothing, False, False, ZALDETIA.CommonLibrary.PKCacheLogLevels.None, False)
            Dim pricing As Object = factory.GetObject("pklibrary", "235", "Pricing", 0)
            ' as the data layer fills in each PK library it hands out
            DirectCast(pricing, VSAPKLibrary).DataAccess = da
            test(pricing)
        Finally
            da.Dispose()
            SQLiteConnection.ClearAllPools()
            Directory.Delete(folder, True)
        End Try
    End Sub

    ' A unit of that frame size (a configured window stands on its own: no sub-unit) in a common of its own.
    Private Shared Function NewUnit(common As VSACommon, width As Single, height As Single) As Window
        Dim unit As New Window()
        unit.SubUnitType = SubUnitTypes.NotSpecified
        unit.Dimensions.Add(New Dimension("Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.Value = width})
        unit.Dimensions.Add(New Dimension("Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric) With {.Value = height})
        Dim ws As New Windowset()
        ws.Windows.Add(unit)
        common.Windows.Add(unit)
        common.WindowSets.Add(ws)
        Return unit
    End Function

    ' The price of a unit of that frame size from its price table.
    Private Shared Function FramePrice(pricing As Object, width As Single, height As Single) As Single
        Dim common As New VSACommon()
        Dim unit = NewUnit(common, width, height)
        Return pricing.DimensionalLookupWithSpecifiedCommon(common, unit, Nothing, PricingVariableDimensions.Frame, False,
                                                            RoundFirst.Height, "Entry Door", 0, 9, pricing.DataAccess)
    End Function

    ' The price mods that pricing leaves on the common of an aluminum bay window (series 1) assembled that way.
    Private Shared Function BayWindowPrice(pricing As Object, assembly As String) As Dictionary(Of String, String)
        Dim common As New VSACommon()
        Dim unit = NewUnit(common, 72, 60)
        unit.SeriesID = 1
        unit.ProductType = ProductTypes.Bay
        Dim question As New Question() With {.BackendName = "Assembly", .DisplayName = "Assembly", .Visible = True,
                                             .QuestionType = QuestionTypes.MultiChoiceText}
        For Each a In {"Knocked Down (Frame Assembled, Handle Installed)", "Assembled"}
            question.Answers.Add(New Answer(a) With {.BackendName = a, .DisplayName = a, .StringValue = a, .Visible = True})
        Next
        question.CurrentAnswer = question.Answers(assembly)
        Dim group As New QuestionGroup() With {.BackendName = "Unit Type"}
        group.Questions.Add(question)
        unit.QuestionGroups.Add(group)
        pricing.Pricing(common)
        Dim mods As New Dictionary(Of String, String)
        For Each m In common.PricingModifiers
            mods.Add(m.Name, m.Value)
        Next
        Return mods
    End Function

    <Fact>
    Public Sub Pricing_ChargesTheWindowByItsPriceBooksRules()
        WithPricing(Sub(pricing)
                        ' book 9 ships a knocked-down aluminum bay window for 319; an assembled one has no such charge
                        Assert.Equal(New Dictionary(Of String, String) From {{"Shipping and Handling", "319"}},
                                     BayWindowPrice(pricing, "Knocked Down (Frame Assembled, Handle Installed)"))
                        Assert.Empty(BayWindowPrice(pricing, "Assembled"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub WindowPrice_IsItsSizesPrice_OrTheNextSizeUpsInItsTable()
        WithPricing(Sub(pricing)
                        Assert.Equal(1250.0F, FramePrice(pricing, 36, 80))
                        ' 40 wide by 80 high is priced as the next width up, 48
                        Assert.Equal(1525.0F, FramePrice(pricing, 40, 80))
                        ' 40 wide by 90 high as the next size up both ways, 48 by 96
                        Assert.Equal(1690.0F, FramePrice(pricing, 40, 90))
                    End Sub)
    End Sub

    <Fact>
    Public Sub WindowPrice_IsRefused_ForASizeBeyondItsTable()
        WithPricing(Sub(pricing)
                        ' wider or higher than the table goes: no price (the data layer's 999999)
                        Assert.Equal(999999.0F, FramePrice(pricing, 60, 80))
                        Assert.Equal(999999.0F, FramePrice(pricing, 36, 100))
                    End Sub)
    End Sub
End Class
