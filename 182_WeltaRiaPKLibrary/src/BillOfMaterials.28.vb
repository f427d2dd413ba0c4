' Builds either a price or a text description for a window's sealed glass unit, chosen by
' FunctionName. The glass sizes are rounded first. The glass type, energy, shape and strength are
' then read from the window. A fixed sequence of queries against the attributes table, each keyed
' by a groupID, picks the two pane thicknesses, a per-square-foot price and surcharges for
' tempering, shape and grilles. The later queries depend on the thicknesses set by the earlier
' ones, so the order of the lookups matters. Each lookup swallows its own errors and leaves its
' variable at its default. Option Strict Off lets the Object-typed search values call String
' methods late-bound.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Globalization
Imports WeltaRia
Imports WeltaRia.PKLibrary.CSSharedFunctions

Partial Public Class BillOfMaterials
  Inherits GeneratedScript_BillOfMaterials

#Region "Cover"

  ''' <summary>
  ''' Returns the price as text when FunctionName is "GetCoverThermoCost"; for any other value it
  ''' returns the uppercased description. Sizes are in inches, and prices are per square foot plus
  ''' flat adders.
  ''' </summary>
  Private Function GetCoverPricing(ByVal ow As Window, ByVal FunctionName As String) As String

    Dim Description As String = ""

    ' A width of zero or less skips rounding and stays as returned, which makes squareFeet zero or
    ' negative.
    Dim GlassWidth As Single = GetGlassWidth(ow)
    If GlassWidth > 0 Then
      GlassWidth = Round(GlassWidth * 25.4 / 20, 1, RoundingDirections.Nearest) * 20 / 25.4 'mm rounded to 2cm then inches
    End If

    Dim GlassHeight As Single = GetGlassHeight(ow)
    If GlassHeight > 0 Then
      GlassHeight = Round(GlassHeight * 25.4 / 20, 1, RoundingDirections.Nearest) * 20 / 25.4 'mm rounded to 2cm then inches
    End If
    ' Area in square feet from the rounded sizes. For example, a rounded 36 by 48 inch pane gives
    ' 1728 / 144 = 12.
    Dim squareFeet As Single = GlassWidth * GlassHeight / 144

    Dim UnitType As String = GetGlassType(ow).ToUpper
    Dim GlassEnergy As String = GetGlassEnergy(ow).ToUpper 'low - e
    Dim GlassShape As String = GetGlassShape(ow)
    ' Non-tempered glass is renamed ANNEALED so it matches the lookup keys. The name is changed
    ' back to NON-TEMPERED just before the description is returned.
    Dim GlassStrength As String = GetGlassStrength(ow).ToUpper.Replace("NON-TEMPERED", "ANNEALED")

    ' Despite its name, this holds the longer side, not a sum. Every size-bracket query compares
    ' it against attr3.
    Dim perimeter As Single = Math.Max(GlassWidth, GlassHeight)

    Dim UnitTypeSearch As Object = UnitType.ToUpper
    Dim GlassEnergySearch As Object = GlassEnergy.ToUpper

    ' Annealed glass is looked up under "ALL" for both panes. For tempered glass, only CLEAR, LOW
    ' E/ARGON and a large SANDBLAST unit keep their own type. A SANDBLAST unit counts as large
    ' when its longer side is over 96 or its area is over 32 sq ft. Every other type is searched
    ' as PATTERN. Any other strength keeps the real type.
    If GlassStrength.ToUpper = "ANNEALED" Then 'all unit types,pattern
      UnitTypeSearch = "ALL"
      GlassEnergySearch = "ALL"
    ElseIf GlassStrength.ToUpper = "TEMPERED" Then
      If UnitTypeSearch = "CLEAR" Then
      ElseIf UnitTypeSearch = "LOW E/ARGON" Then
      ElseIf UnitTypeSearch = "SANDBLAST" Then
        If (perimeter > 96) Or squareFeet > 32 Then
        Else
          UnitTypeSearch = "PATTERN"
        End If
      Else
        UnitTypeSearch = "PATTERN"
      End If
    End If

    ' These are the starting minimum thicknesses for the two panes. Shaped (non-rectangular) glass
    ' starts at 4 instead of 3. The shape comparison is case-sensitive here.
    Dim prevSize As Single = 3
    Dim prevSizeH As Single = 3
    If GlassShape <> "Rectangle" Then
      prevSize = 4
      prevSizeH = 4
    End If

    ' Finds the thinnest thickness (flddesc) of at least prevSize in group 398 whose size limits
    ' (attr3 for the longer side, attrvalue for the area) fit this pane. Commas are swapped for
    ' dots so the numbers stay valid SQL literals in any culture.
    Dim q As String = "select top 1 flddesc from attributes where groupID = 398 and  attr1 = '" & GlassStrength.Replace("'", "''") & "' and  attr2 = '" & UnitTypeSearch.Replace("'", "''") & "' and convert(float, attr3) >= " & perimeter.ToString.Replace(",", ".") & " and convert(float,attrvalue) >= " & squareFeet.ToString.Replace(",", ".") & " and convert(float,flddesc) >= " & prevSize.ToString.Replace(",", ".") & " order by convert(float,flddesc) ASC" 'returns mins
    Dim tempOrderMin As Single = 3
    Try
      Dim objAccess As New PKDataAccess(Me)
      Dim oTable As DataTable = Nothing
      Dim ds As DataSet = objAccess.ExecuteQuery(q)
      If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

      If Not oTable Is Nothing Then
        For Each dr As DataRow In oTable.Rows
          ' The result is parsed with the invariant culture, so a stored "4.5" reads as 4.5
          ' whatever the machine locale. If there is no row or the query fails, prevSize keeps its
          ' starting value.
          tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
          prevSize = tempOrderMin
        Next
      End If
    Catch ex As Exception

    End Try


    ' The same thickness search runs for the second pane, keyed by the energy search value. It
    ' sets prevSizeH independently of prevSize.
    q = "select top 1 flddesc from attributes where groupID = 398 and  attr1 = '" & GlassStrength.Replace("'", "''") & "' and  attr2 = '" & GlassEnergySearch.Replace("'", "''") & "' and convert(float, attr3) >= " & perimeter.ToString.Replace(",", ".") & _
        " and convert(float,attrvalue) >= " & squareFeet.ToString.Replace(",", ".") & " and convert(float,flddesc) >= " & prevSizeH.ToString.Replace(",", ".") & _
        " order by convert(float,flddesc) ASC" 'returns mins
    tempOrderMin = 3
    Try
      Dim objAccess As New PKDataAccess(Me)
      Dim oTable As DataTable = Nothing
      Dim ds As DataSet = objAccess.ExecuteQuery(q)
      If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

      If Not oTable Is Nothing Then
        For Each dr As DataRow In oTable.Rows
          tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
          prevSizeH = tempOrderMin
        Next
      End If
    Catch ex As Exception

    End Try

    ' The ALL and PATTERN substitutions are dropped here. All later lookups, and the description,
    ' use the window's real type and energy.
    UnitTypeSearch = UnitType.ToUpper
    GlassEnergySearch = GlassEnergy.ToUpper
    ' Raises the first pane's thickness to the nearest value at least prevSize listed for the real
    ' unit type in group 399.
    q = "select top 1 attr2 from attributes where groupID = 399 and  attr1 = '" & UnitTypeSearch.Replace("'", "''") & "' and convert(float,attr2) >= " & prevSize.ToString.Replace(",", ".") & " order by convert(float,attr2) ASC"
    Try
      Dim objAccess As New PKDataAccess(Me)
      Dim oTable As DataTable = Nothing
      Dim ds As DataSet = objAccess.ExecuteQuery(q)
      If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

      If Not oTable Is Nothing Then
        For Each dr As DataRow In oTable.Rows
          tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
          ' With Option Strict Off, the Single is converted to text and parsed as a whole number.
          ' A fractional stored value makes Integer.Parse throw; the exception is caught and
          ' prevSize keeps its prior value.
          prevSize = Integer.Parse(tempOrderMin)

        Next
      End If
    Catch ex As Exception

    End Try

    Dim tempGlassPrice As Single = 0
    ' This is the key for a whole-unit price. For example, 4, CLEAR, 3, LOW E/ARGON and TEMPERED
    ' produce "4 CLEAR 3 LOW E/ARGON TEMPERED". Single.ToString uses the current culture here.
    Dim glassDesc As String = prevSize.ToString.ToUpper + " " + UnitTypeSearch.ToUpper + " " + prevSizeH.ToString.ToUpper() + " " + GlassEnergySearch.ToUpper + " " + GlassStrength.ToUpper

    ' Takes the per-square-foot price of the smallest size bracket in group 400 that fits both the
    ' longer side and the area. tempGlassPrice stays 0 when no bracket matches.
    q = "select top 1 flddesc from attributes where groupID = 400 and  attr1 = '" & glassDesc.Replace("'", "''") & "' and convert(float,attr3) >= " & perimeter.ToString.Replace(",", ".") & " and convert(float,attrvalue) >= " & squareFeet.ToString.Replace(",", ".") & " order by convert(float,attr3) ASC, convert(float,attrvalue) ASC"
    Try
      Dim objAccess As New PKDataAccess(Me)
      Dim oTable As DataTable = Nothing
      Dim ds As DataSet = objAccess.ExecuteQuery(q)
      If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

      If Not oTable Is Nothing Then
        For Each dr As DataRow In oTable.Rows
          tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
          tempGlassPrice = tempOrderMin

        Next
      End If
    Catch ex As Exception

    End Try

    ' Uses the thicker of the two panes. CInt rounds a fractional value to a whole number, for
    ' example 5.5 to 6.
    Dim prevMax As Integer = CInt(Math.Max(prevSize, prevSizeH))

    Dim basePriceBase As Single = 0

    ' attr1 is compared as text, so it must equal the thickness string exactly. attr3 holds the
    ' base per-square-foot price for that thickness.
    q = "select top 1 attr3 from attributes where groupID = 401 and  attr1 = '" & prevMax.ToString.Replace("'", "''") & "' " & _
        "order by attr1 ASC"

    Try
      Dim objAccess As New PKDataAccess(Me)
      Dim oTable As DataTable = Nothing
      Dim ds As DataSet = objAccess.ExecuteQuery(q)
      If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

      If Not oTable Is Nothing Then
        For Each dr As DataRow In oTable.Rows
          tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
          basePriceBase = tempOrderMin

        Next
      End If
    Catch ex As Exception

    End Try

    Dim thickAddW As Single = 0
    Dim thickAddH As Single = 0

    ' Only TEMPERED matches here, because NON-TEMPERED was already renamed to ANNEALED. Each pane
    ' then adds the tempering amount (attrvalue) listed for its own thickness.
    If GlassStrength.ToUpper.Contains("TEMPERED") Then
      q = "select top 1 attrvalue from attributes where groupID = 401 and  attr1 = '" & prevSize.ToString.Replace("'", "''") &
          "' order by attr1 ASC"
      Try
        Dim objAccess As New PKDataAccess(Me)
        Dim oTable As DataTable = Nothing
        Dim ds As DataSet = objAccess.ExecuteQuery(q)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

        If Not oTable Is Nothing Then
          For Each dr As DataRow In oTable.Rows
            tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
            thickAddW = tempOrderMin

          Next
        End If
      Catch ex As Exception

      End Try

      ' The second pane's tempering adder is looked up by prevSizeH. It is summed separately from
      ' the first pane's adder.
      q = "select top 1 attrvalue from attributes where groupID = 401 and  attr1 = '" & prevSizeH.ToString.Replace("'", "''") &
  "' order by attr1 ASC"
      Try
        Dim objAccess As New PKDataAccess(Me)
        Dim oTable As DataTable = Nothing
        Dim ds As DataSet = objAccess.ExecuteQuery(q)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

        If Not oTable Is Nothing Then
          For Each dr As DataRow In oTable.Rows
            tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
            thickAddH = tempOrderMin

          Next
        End If
      Catch ex As Exception

      End Try

    End If

    Dim thickAdd As Single = 0

    ' Shaped glass gets a flat adder from group 402 keyed by the shape name. If no row is found or
    ' the query fails, the adder stays 999998.
    If GlassShape <> "Rectangle" Then
      thickAdd = 999998

      ' There is no TOP 1 here, so when several rows match, the loop keeps the last one read.
      q = "select attr3 from attributes where groupID = 402 and  attr2 = '" & GlassShape.Replace("'", "''") & "'"
      Try
        Dim objAccess As New PKDataAccess(Me)
        Dim oTable As DataTable = Nothing
        Dim ds As DataSet = objAccess.ExecuteQuery(q)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

        If Not oTable Is Nothing Then
          For Each dr As DataRow In oTable.Rows
            tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
            thickAdd = tempOrderMin

          Next
        End If
      Catch ex As Exception

      End Try

      ' Large shaped units multiply the adder. For example, a 50 adder on a 35 sq ft unit with a
      ' 90 inch longer side meets only the second test and becomes 100.
      If squareFeet > 40 Or Math.Max(GlassWidth, GlassHeight) > 96 Then
        thickAdd *= 2.5
      ElseIf squareFeet > 30 Or Math.Max(GlassWidth, GlassHeight) > 92 Then
        thickAdd *= 2
      End If

    End If

    Dim UnitTypePriceBase As Single = 0
    ' Adds the coating or type price for the first pane from group 399 at exactly the pane's
    ' thickness. CLEAR glass adds nothing.
    If Not UnitTypeSearch.ToUpper = "CLEAR" Then

      q = "select attrvalue from attributes where groupID = 399 and  attr1 = '" & UnitTypeSearch.ToString.Replace("'", "''") & "' and attr2 = '" & prevSize.ToString.Replace(",", ".") & "'"
      Try
        Dim objAccess As New PKDataAccess(Me)
        Dim oTable As DataTable = Nothing
        Dim ds As DataSet = objAccess.ExecuteQuery(q)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

        If Not oTable Is Nothing Then
          For Each dr As DataRow In oTable.Rows
            tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
            UnitTypePriceBase = tempOrderMin

          Next
        End If
      Catch ex As Exception

      End Try

    End If

    Dim UnitTypePrice As Single = 0
    ' The matching per-square-foot adder for the second pane's energy option. It is skipped when
    ' that value is CLEAR.
    If Not GlassEnergySearch.ToUpper = "CLEAR" Then

      q = "select attrvalue from attributes where groupID = 399 and  attr1 = '" & GlassEnergySearch.ToString.Replace("'", "''") & "' and attr2 = '" & prevSizeH.ToString.Replace(",", ".") & "'"

      Try
        Dim objAccess As New PKDataAccess(Me)
        Dim oTable As DataTable = Nothing
        Dim ds As DataSet = objAccess.ExecuteQuery(q)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

        If Not oTable Is Nothing Then
          For Each dr As DataRow In oTable.Rows
            tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
            UnitTypePrice = tempOrderMin

          Next
        End If
      Catch ex As Exception

      End Try

    End If

    Dim prevDesc As String = ""

    Dim GrillPrice As Single = 0
    Dim UnitGrill As String = "NONE"
    If ow.Grilleapp IsNot Nothing Then
      UnitGrill = ow.Grilleapp.DisplayName
    End If

    ' A grille counts as absent when the name is "NONE" or a single space. In that case GrillPrice
    ' stays 0 and no grille text is added.
    If UnitGrill.ToUpper <> "NONE" And UnitGrill.ToUpper <> " " Then

      Dim GrillPatternLookup As String = getinstructionvaluebyname(ow, "Current", "Grill Pattern")
      Dim GrillPatternAnswerH As Single = Val(GetGrillPatternAnswer(ow, "Number High").Replace(",", "."))
      Dim GrillPatternAnswerW As Single = Val(GetGrillPatternAnswer(ow, "Number Wide").Replace(",", "."))
      ' Pattern index 5 counts one fewer high bar than the answer states.
      If ow.Grillepattern.GPI = 5 Then
        GrillPatternAnswerH -= 1
      End If
      Dim Vbars As String = GetGrillPatternAnswer(ow, "Vertical Bars")
      Dim Hbars As String = GetGrillPatternAnswer(ow, "Horizontal Bars")
      Dim GrillIextColor As String = getinstructionvaluebyname(ow, "Current", "Grill Exterior Color")
      Dim GrillIntColor As String = getinstructionvaluebyname(ow, "Current", "Grill Interior Color")

      Dim GrillBarVal As Single = 0
      Dim GrillBarSpacing As String
      Dim GrillBarType As String = getinstructionvaluebyname(ow, "Current", "Grill Bar Type")

      GrillBarSpacing = GetGrilleBarSpacing(ow)

      ' Simulated bars without a spacer, and an empty bar type, skip all grille pricing and text.
      ' Only real bars and simulated-with-spacer bars are priced.
      Dim blnSN As Boolean = False

      If GrillBarType.Contains("Simulated") Then
        If Not GrillBarType.Contains("Spacer") Then blnSN = True
      ElseIf GrillBarType = "" Then
        blnSN = True
      End If

      If Not blnSN Then

        ' Maps the exterior color name to the code stored in attr2 of group 406. With no row, the
        ' name itself is used in the price lookups.
        q = "select attr2 from attributes where groupID = 406 and  attr1 = '" & GrillIextColor.Replace("'", "''") & "'"
        Try
          Dim objAccess As New PKDataAccess(Me)
          Dim oTable As DataTable = Nothing
          Dim ds As DataSet = objAccess.ExecuteQuery(q)
          If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

          If Not oTable Is Nothing Then
            For Each dr As DataRow In oTable.Rows

              GrillIextColor = dr(0).ToString

            Next
          End If
        Catch ex As Exception

        End Try

        q = "select attr2 from attributes where groupID = 406 and  attr1 = '" & GrillIntColor.Replace("'", "''") & "'"
        Try
          Dim objAccess As New PKDataAccess(Me)
          Dim oTable As DataTable = Nothing
          Dim ds As DataSet = objAccess.ExecuteQuery(q)
          If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

          If Not oTable Is Nothing Then
            For Each dr As DataRow In oTable.Rows

              GrillIntColor = dr(0).ToString

            Next
          End If
        Catch ex As Exception

        End Try


        ' Extra bars are added for the edge layouts. Where more than one phrase matches, the later
        ' check wins. For example, 2 wide with "LEFT & RIGHT" becomes 2 + 3 = 5.
        If Vbars.ToUpper.Contains("LEFT ONLY") Or Vbars.ToUpper.Contains("RIGHT ONLY") Then GrillBarVal = 2
        If Vbars.ToUpper.Contains("LEFT & RIGHT") Then GrillBarVal = 3
        If Vbars.ToUpper.Contains("CENTERED") Then GrillBarVal = 2

        Dim GrillPatH As Single = 0

        If Hbars.ToUpper.Contains("TOP & BOTTOM") Then GrillPatH = 3

        If Hbars.ToUpper.Contains("BOTTOM ONLY") Or Hbars.ToUpper.Contains("TOP ONLY") Then GrillPatH = 2
        If Hbars.ToUpper.Contains("CENTERED") Then GrillPatH = 2

        GrillPatternAnswerH += GrillPatH
        GrillPatternAnswerW += GrillBarVal

        ' Only simulated bars that have a spacer reach this point. They are renamed to the
        ' back-to-back spacer grille name used in the price keys.
        If GrillBarType.Contains("Simulated") Then
          UnitGrill = UnitGrill.Replace("Simulated Divided Lite ", "BACK TO BACK (SDL SPACER)")
        End If

        If GrillPatternLookup.ToUpper = "BORDER" Then
          prevDesc = UnitGrill & " " & GrillPatternLookup & " " & GrillPatternAnswerW & " X " & GrillPatternAnswerH

        ElseIf GrillPatternLookup.ToUpper = "VALANCIA" Then
          ' VALANCIA shows the high count minus 2 again, followed by the bar spacing measured from
          ' the top of the glass.
          prevDesc = UnitGrill & " " & GrillPatternLookup & " " & GrillPatternAnswerW & " X " & (GrillPatternAnswerH - 2) & " - " & GrillBarSpacing & " from top of the glass to bottom edge of lowest grille bar"

        ElseIf GrillPatternLookup.ToUpper = "STANDARD" Then
          prevDesc = UnitGrill & " " & GrillPatternLookup & " " & GrillPatternAnswerW & " X " & GrillPatternAnswerH

        Else
          prevDesc = UnitGrill & " " & GrillPatternLookup & " SEE DRAWING"
        End If

        If Not GrillBarType.Contains("Simulated") Then
          prevDesc &= " EXT :" & GrillIextColor & " INT: " & GrillIntColor

        End If

        ' A color code starting with S sets a nominal unit price of 2. This skips every group 405
        ' lookup, but the 2 is still multiplied by the bar counts. The note is appended without a
        ' leading space.
        If GrillIextColor.ToUpper.StartsWith("S") Or GrillIntColor.ToUpper.StartsWith("S") Then
          GrillPrice = 2 'sdi will provide painted grille price
          prevDesc += "SDI TO PROVIDE PAINTED GRILLS"

        End If

        ' The grille price is looked up in group 405 by grille name, exterior color and interior
        ' color. If that finds nothing, the next block retries with the colors swapped between
        ' attr2 and attr3.
        If GrillPrice = 0 Then
          q = "select attrvalue from attributes where groupID = 405 and  attr1 = '" & UnitGrill.Replace("'", "''") & "' and attr2 = '" & GrillIextColor.Replace("'", "''") & "' and attr3 = '" & GrillIntColor.Replace("'", "''") & "'"
          'Window Price PIECE

          Try
            Dim objAccess As New PKDataAccess(Me)
            Dim oTable As DataTable = Nothing
            Dim ds As DataSet = objAccess.ExecuteQuery(q)
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

            If Not oTable Is Nothing Then
              For Each dr As DataRow In oTable.Rows
                tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
                GrillPrice = tempOrderMin

              Next
            End If
          Catch ex As Exception

          End Try

        End If

        If GrillPrice = 0 Then

          q = "select attrvalue from attributes where groupID = 405 and  attr1 = '" & UnitGrill.Replace("'", "''") & "' and attr2 = '" & GrillIntColor.Replace("'", "''") & "' and attr3 = '" & GrillIextColor.Replace("'", "''") & "'"
          'Window Price PIECE

          Try
            Dim objAccess As New PKDataAccess(Me)
            Dim oTable As DataTable = Nothing
            Dim ds As DataSet = objAccess.ExecuteQuery(q)
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

            If Not oTable Is Nothing Then
              For Each dr As DataRow In oTable.Rows
                tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
                GrillPrice = tempOrderMin

              Next
            End If
          Catch ex As Exception

          End Try

        End If

        ' The third try treats any three-character color code as the generic NSTD color.
        If GrillPrice = 0 Then

          If GrillIntColor.Length = 3 Then GrillIntColor = "NSTD"
          If GrillIextColor.Length = 3 Then GrillIextColor = "NSTD"

          q = "select attrvalue from attributes where groupID = 405 and  attr1 = '" & UnitGrill.Replace("'", "''") & "' and attr2 = '" & GrillIntColor.Replace("'", "''") & "' and attr3 = '" & GrillIextColor.Replace("'", "''") & "'"
          'Window Price PIECE

          Try
            Dim objAccess As New PKDataAccess(Me)
            Dim oTable As DataTable = Nothing
            Dim ds As DataSet = objAccess.ExecuteQuery(q)
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

            If Not oTable Is Nothing Then
              For Each dr As DataRow In oTable.Rows
                tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
                GrillPrice = tempOrderMin

              Next
            End If
          Catch ex As Exception

          End Try

        End If

        ' The last try uses the exterior/interior order with the same NSTD replacement. The
        ' 3-character checks change nothing here, because NSTD has four characters.
        If GrillPrice = 0 Then

          If GrillIntColor.Length = 3 Then GrillIntColor = "NSTD"
          If GrillIextColor.Length = 3 Then GrillIextColor = "NSTD"

          q = "select attrvalue from attributes where groupID = 405 and  attr1 = '" & UnitGrill.Replace("'", "''") & "' and attr2 = '" & GrillIextColor.Replace("'", "''") & "' and attr3 = '" & GrillIntColor.Replace("'", "''") & "'"
          'Window Price PIECE

          Try
            Dim objAccess As New PKDataAccess(Me)
            Dim oTable As DataTable = Nothing
            Dim ds As DataSet = objAccess.ExecuteQuery(q)
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then oTable = ds.Tables(0)

            If Not oTable Is Nothing Then
              For Each dr As DataRow In oTable.Rows
                tempOrderMin = Single.Parse(dr(0).ToString, NumberStyles.Any, CultureInfo.InvariantCulture.NumberFormat)
                GrillPrice = tempOrderMin

              Next
            End If
          Catch ex As Exception

          End Try

        End If

        ' The piece price is multiplied by the high and wide counts. For example, 3 × 3 high × 4
        ' wide = 36. A missing price or a zero count leaves 0, which then becomes 999998.
        GrillPrice *= GrillPatternAnswerH * GrillPatternAnswerW
        If GrillPrice = 0 Then GrillPrice = 999998

      End If

    End If

    ' This is the per-square-foot price built from parts: base thickness, tempering for each pane,
    ' and the type and energy coatings.
    Dim priceBase As Single = basePriceBase + thickAddW + thickAddH + UnitTypePriceBase + UnitTypePrice
    Dim fullPrice As Single = 0

    ' The whole-unit price wins only when it was found and is cheaper than the parts total. It
    ' bills at least 3 sq ft, while the parts route bills at least 4. For example, 8 against 10 on
    ' 2 sq ft gives 8 × 3 = 24 before adders.
    If tempGlassPrice > 0 And (tempGlassPrice < priceBase) Then 'use new calc
      fullPrice = tempGlassPrice
      If (squareFeet < 3) Then squareFeet = 3
    Else
      If (squareFeet < 4) Then squareFeet = 4
      fullPrice = priceBase
    End If

    ' Long, narrow panes cost more. For example, 100 by 8 has a ratio of 12.5 and gets ×1.3, while
    ' 60 by 10 has a ratio of 6 and gets ×1.15. A zero side makes the Single division Infinity,
    ' which takes the 1.3 branch.
    If (Math.Max(GlassWidth, GlassHeight) / Math.Min(GlassWidth, GlassHeight)) > 10 Then
      fullPrice = fullPrice * 1.3
    ElseIf (Math.Max(GlassWidth, GlassHeight) / Math.Min(GlassWidth, GlassHeight)) > 5 Then
      fullPrice = fullPrice * 1.15
    End If

    ' The final price is the per-square-foot price times the billed area, plus the flat shape and
    ' grille adders. squareFeet may already have been raised to its minimum above.
    priceBase = fullPrice * squareFeet + thickAdd + GrillPrice

    Dim SealantWidth As String = ""

    ' The text of assembly instruction "586" goes verbatim into the description as the third
    ' dimension.
    SealantWidth = GetCurrentAssemblyInstruction("586")


    Dim UnitStyle As String = GetCurrentAssemblyInstruction("469")
    Dim UType As String 'double or triplepane
    If UnitStyle.ToUpper.Contains("TRIPLE") Then
      UType = "Triple Sealed Unit: "
    Else
      UType = "Double Sealed Unit: "
    End If
    ' The description uses the unrounded sizes, passing 0.03125 (1/32) to dec2frac, while pricing
    ' used the rounded ones. The thicknesses and type names are those left after all the lookups.
    Description = UType & dec2frac(GetGlassWidth(ow), 0.03125F) & " X " & dec2frac(GetGlassHeight(ow), 0.03125F) & " X " & SealantWidth & " - " & prevSize & "mm " & UnitTypeSearch & " " & prevSizeH & "mm " & GlassEnergySearch & " " & GlassStrength

    If GlassShape.ToUpper <> "RECTANGLE" Then
      Description &= " " & GlassShape
      If ow.ParentWindowset IsNot Nothing Then
        If ow.ParentWindowset.Facing <> FacingTypes.None Then
          Description &= " Facing " & ow.ParentWindowset.Facing.ToString
        End If
      End If
    End If
    If prevDesc.ToUpper <> "" Then
      Description &= " w/ Grills:" & prevDesc
    End If


    ' This is a text match on the assembled description, so it depends on the exact format of the
    ' dimensions above.
    If Description.Contains("22 X 9 X 1") And Description.Contains("Sunburst") Then
      Description = Description.Replace("Sunburst", "Sunburst (Murano)")
    End If
    ' The warranty note depends on the thicker pane, for example 5 and 3 give 5, which is more
    ' than 4.
    If prevMax > 4 Then
      Description &= " 10 Years Warranty"
    End If
    ' Door panels with the Standard Complete Line family and a blinds glazing method replace the
    ' whole description with the glass size's display name. Any failure in the chain leaves the
    ' built description as it was.
    Try
      If ow.QuestionGroups(qgDOORPANEL) IsNot Nothing Then
        If ow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY) IsNot Nothing Then
          If ow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer IsNot Nothing Then
            If ow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName = "Standard Complete Line" Then
              If ow.QuestionGroups(qgDOORPANEL).Questions("Standard Glazing Method") IsNot Nothing Then
                If ow.QuestionGroups(qgDOORPANEL).Questions("Standard Glazing Method").CurrentAnswer IsNot Nothing Then
                  If ow.QuestionGroups(qgDOORPANEL).Questions("Standard Glazing Method").CurrentAnswer.BackendName.ToUpper.Contains("BLINDS") Then

                    If ow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                      If ow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE).CurrentAnswer IsNot Nothing Then
                        Description = ow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE).CurrentAnswer.DisplayName & " Blink raise and lower integral blinds with frame white HP"
                      End If
                    End If
                  End If
                End If
              End If
            End If
          End If
        End If
      End If
    Catch ex As Exception

    End Try


    ' The template note is appended even after the door panel replacement, but only for window
    ' products.
    If GetAnswerBackendName(ow, qgUNITTYPE, "Template Required").ToUpper.Contains("YES") Then
      If ow.ProductType = ProductTypes.Window Then
        Description &= " ACCORDING TO TEMPLATE"
      End If
    End If

    ' The price string uses Single.ToString in the current culture, so the decimal separator
    ' follows the machine locale.
    If FunctionName = "GetCoverThermoCost" Then
      Return priceBase.ToString
    End If

    ' Reverses the ANNEALED renaming for display. The whole text is uppercased first, so any
    ' lowercase "annealed" is converted too.
    Return Description.ToUpper.Replace("ANNEALED", "NON-TEMPERED")

  End Function

#End Region

End Class
