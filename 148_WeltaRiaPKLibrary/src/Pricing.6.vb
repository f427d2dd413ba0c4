' Part of the Pricing class that reads door and sidelite glass answers, prices glass from the
' attributes table, picks discount buckets and turns coded discounts into discount pricing
' modifiers. ApplyCustomDiscounts builds a code for each window and checks it against
' AvailableDiscounts through IsDiscountMatchCode. It then picks the last matching record, resolves
' the target modifier name and writes a negative "... Discount" modifier. The slider grille and
' extension routines read "G|" and "E|" records the same way. Every discount routine reads and
' writes oC.PricingModifiers, so the base price modifiers it scales must already be present when
' it runs.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.ParadigmPlusFunctions
Imports ZALDETIA.DataLayer.DALGlobals
Imports WeltaRia.PKLibrary.CSSharedFunctions


Partial Public Class Pricing
  Inherits GeneratedScript_Pricing
#Region "Glass Pricing"
  ''' <summary>
  ''' Maps the glass family answer to a manufacturer value. It returns Undefined when the family
  ''' question is absent or when no known keyword appears in the answer.
  ''' </summary>
  Private Function GetHingeDoorGlassManufacturerEnum(ow As Window) As DoorGlassManufacturer
    Dim qGlassFamily As Question
    Dim f_qgSECTION, f_qSIDELITEGLASSFAMILY, f_qGlassFamily As String
    Dim GlassFamilyAnswer As String
    Dim DoorManufacturer As DoorGlassManufacturer = DoorGlassManufacturer.Undefined
    f_qgSECTION = ""
    f_qSIDELITEGLASSFAMILY = ""
    f_qGlassFamily = ""

    ' Sidelite panels read the sidelite section and question, and every other product type reads
    ' the door panel ones.
    Select Case ow.ProductType
      Case ProductTypes.SideLitePanel
        f_qgSECTION = qgSIDELITEPANEL
        f_qSIDELITEGLASSFAMILY = qSIDELITEGLASSFAMILY
        f_qGlassFamily = qSIDELITEGLASSFAMILY
      Case Else
        f_qgSECTION = qgDOORPANEL
        f_qSIDELITEGLASSFAMILY = qDOORPANELGLASSFAMILY
        f_qGlassFamily = qDOORPANELGLASSFAMILY
    End Select
    qGlassFamily = GetQuestion(ow, f_qgSECTION, f_qSIDELITEGLASSFAMILY)
    If IsNothing(qGlassFamily) = False Then
      ' The backend name is uppercased so that the keyword tests below ignore case.
      GlassFamilyAnswer = GetAnswerBackendName(ow, f_qgSECTION, f_qGlassFamily).ToUpper

      ' The tests run in this fixed order and the first substring hit wins, so an answer
      ' containing both "STANDARD" and "FUSION" yields Standard.
      If GlassFamilyAnswer.Contains("NOVATECH") Then
        DoorManufacturer = DoorGlassManufacturer.Novatech
      ElseIf GlassFamilyAnswer.Contains("SPECIALTY") Then 'Masonite 
        DoorManufacturer = DoorGlassManufacturer.Masonite
      ElseIf GlassFamilyAnswer.Contains("ODL") Then
        DoorManufacturer = DoorGlassManufacturer.ODL
      ElseIf GlassFamilyAnswer.Contains("SELECT") Then '' Verre Select 
        DoorManufacturer = DoorGlassManufacturer.VerreSelect
      ElseIf GlassFamilyAnswer.Contains("VITRE") Then   'Vitre Art
        DoorManufacturer = DoorGlassManufacturer.VitreArt
      ElseIf GlassFamilyAnswer.Contains("TRIMLITE") Then
        DoorManufacturer = DoorGlassManufacturer.Trimelite
      ElseIf GlassFamilyAnswer.Contains("STANDARD") Then
        DoorManufacturer = DoorGlassManufacturer.Standard
      ElseIf GlassFamilyAnswer.Contains("FUSION") Then
        DoorManufacturer = DoorGlassManufacturer.Fusion
      ElseIf GlassFamilyAnswer.Contains("NO GLASS") Then
        DoorManufacturer = DoorGlassManufacturer.NoGlass
      End If

    End If
    Return DoorManufacturer
  End Function


  ''' <summary>
  ''' Returns the glass size text for a door or sidelite: either the uppercased answer, or a custom
  ''' "width X height" string when ReturnSizeIfCustom is set. It returns an empty string when the
  ''' size question is absent.
  ''' </summary>
  Private Function GetHingeDoorGlassSize(ow As Window, Optional ReturnSizeIfCustom As Boolean = False) As String
    Dim qGlassSize As Question

    Dim f_qgSECTION = ""
    Dim f_qGlassSize = ""
    Dim f_qGlassFamily = ""
    ' These names are literal question names, not constants, so renaming those questions in the
    ' configuration breaks the custom size lookups.
    Dim f_CustomDoorGlassSize = ""
    Dim f_CustomDoorGlasHeight = ""
    Dim GlassSizeAnswer As String

    Dim CustomHeight, CustomSize As Single
    Dim FinalGlassSizeResult As String = ""
    Dim CustomWidth, CustomHeight2 As Single

    Select Case ow.ProductType
      Case ProductTypes.SideLitePanel
        f_qgSECTION = qgSIDELITEPANEL
        f_qGlassSize = qSIDELITEGLASSSIZE
        f_qGlassFamily = qSIDELITEGLASSFAMILY
        f_CustomDoorGlassSize = "Sidelite Custom Glass Size"
        f_CustomDoorGlasHeight = "Sidelite Custom Glass Height"
      Case Else
        f_qgSECTION = qgDOORPANEL
        f_qGlassSize = qDOORPANELGLASSSIZE
        f_qGlassFamily = qDOORPANELGLASSFAMILY
        f_CustomDoorGlassSize = "Custom Door Glass Size"
        f_CustomDoorGlasHeight = "Custom Door Glass Height"
    End Select
    qGlassSize = GetQuestion(ow, f_qgSECTION, f_qGlassSize)

    If IsNothing(qGlassSize) = False Then
      ' When the size question is hidden, only hinged patio doors can report a size, and only from
      ' the custom width and height answers.
      If qGlassSize.Visible = False Then  ' Wood Frames
        If ow.ProductType = ProductTypes.HingedPatioDoor Then  'Not True for Sliders Hinged UnUsed still here
          If ReturnSizeIfCustom = True Then
            CustomWidth = GetAnswerFloatValue(ow, f_qgSECTION, f_CustomDoorGlassSize)
            CustomHeight = GetAnswerFloatValue(ow, f_qgSECTION, f_CustomDoorGlasHeight)
            ' Each dimension is converted by dec2frac to sixteenth-inch precision. A zero width
            ' leaves just the height text, and a zero height leaves a trailing " X ".
            If CustomWidth > 0 Then
              FinalGlassSizeResult = CSSharedFunctions.dec2frac(CustomWidth, 1 / 16)
              FinalGlassSizeResult = FinalGlassSizeResult & " X "
            End If
            If CustomHeight > 0 Then
              FinalGlassSizeResult = FinalGlassSizeResult & CSSharedFunctions.dec2frac(CustomHeight, 1 / 16)
            End If
          Else
            FinalGlassSizeResult = ""
          End If
        Else
          FinalGlassSizeResult = ""
        End If
      Else
        GlassSizeAnswer = GetAnswerBackendName(ow, f_qgSECTION, f_qGlassSize).ToUpper
        ' Any preset answer containing CUSTOM defers to the custom dimension answers, and callers
        ' that did not ask for custom sizes get an empty string.
        If GlassSizeAnswer.ToUpper.Contains("CUSTOM") Then
          If ReturnSizeIfCustom = True Then
            CustomSize = GetAnswerFloatValue(ow, f_qgSECTION, f_CustomDoorGlassSize)
            CustomHeight2 = GetAnswerFloatValue(ow, f_qgSECTION, f_CustomDoorGlasHeight)
            If CustomSize > 0 Then
              FinalGlassSizeResult = CSSharedFunctions.dec2frac(CustomSize, 1 / 16)
              FinalGlassSizeResult = FinalGlassSizeResult & " X "
            End If
            If CustomHeight2 > 0 Then
              FinalGlassSizeResult = FinalGlassSizeResult & CSSharedFunctions.dec2frac(CustomHeight2, 1 / 16)
            End If
          Else
            FinalGlassSizeResult = ""
          End If
        Else
          ' Non-custom answers are returned uppercased, exactly as the backend name reads.
          FinalGlassSizeResult = GlassSizeAnswer
        End If
      End If
    End If
    Return FinalGlassSizeResult
  End Function
#End Region

#Region "Paint Discount"
  ''' <summary>
  ''' Returns a price multiplier from the named discount, using the highest bucket percent among
  ''' buckets whose name holds the client code ("C:") or the group code ("G:"). For example, 15
  ''' percent gives (100 − 15) / 100 = 0.85.
  ''' </summary>
  Private Function GetPaintMultiplier(DiscountName As String, oc As VSACommon) As Single
    Dim MyPcntDiscount As Single = 1 ' 100 percent
    Dim PaintDisc As ZALDETIA.CommonLibrary.DiscountInfo = Nothing
    For Each odiscinfo As ZALDETIA.CommonLibrary.DiscountInfo In oc.AvailableDiscountInfos
      ' The discount name comparison ignores case, and the first matching DiscountInfo is used.
      If odiscinfo.Name.ToUpper = DiscountName.ToUpper Then
        PaintDisc = odiscinfo
        Exit For
      End If
    Next
    Dim Pcnt As Single = 0
    Dim ICCcode As String = "C:" & GetClientIntegrationID(oc)
    Dim Groupcode As String = "G:" & GetClientGroup(oc)
    ' A missing discount, missing buckets or no matching bucket leaves Pcnt at 0, which yields a
    ' multiplier of 1.
    If IsNothing(PaintDisc) = False Then
      If IsNothing(PaintDisc.Buckets) = False Then
        For Each obucket In PaintDisc.Buckets
          If obucket.Name.ToUpper.Contains(ICCcode) Then
            If obucket.DiscountPercent > Pcnt Then
              Pcnt = obucket.DiscountPercent
            End If
          ElseIf obucket.Name.ToUpper.Contains(Groupcode) Then
            If obucket.DiscountPercent > Pcnt Then
              Pcnt = obucket.DiscountPercent
            End If
          End If
        Next
        Dim MultBy As Single = 100 - Pcnt
        ' A percent of 100 or more would give a zero or negative multiplier, so it falls back to 1
        ' (no discount) instead.
        If MultBy > 0 Then
          MyPcntDiscount = MultBy / 100
        Else
          MyPcntDiscount = 1
        End If
      End If
    End If
    Return MyPcntDiscount
  End Function
  ''' <summary>
  ''' Picks the single best date-valid bucket of the named discount, matching by client, group,
  ''' region or group-region code. It returns Nothing when nothing qualifies.
  ''' </summary>
  Private Function GetDiscountBucketGeneric(DiscountName As String, oc As VSACommon) As ZALDETIA.CommonLibrary.DiscountBucket
    Dim PaintDisc As ZALDETIA.CommonLibrary.DiscountInfo = Nothing
    Dim selectedBucket As ZALDETIA.CommonLibrary.DiscountBucket = Nothing
    For Each odiscinfo As ZALDETIA.CommonLibrary.DiscountInfo In oc.AvailableDiscountInfos
      If odiscinfo.Name.ToUpper = DiscountName.ToUpper Then
        PaintDisc = odiscinfo
        Exit For
      End If
    Next
    Dim ICCcode As String = GetClientIntegrationID(oc)
    Dim Groupcode As String = GetClientGroup(oc)
    Dim Regioncode As String = GetClientRegion(oc, ICCcode)
    Dim ICCcodestr As String = "C:" & ICCcode
    Dim Groupcodestr As String = "G:" & Groupcode
    Dim Regionstr As String = "R:" & Regioncode
    ' The group-region key combines both codes, for example "GR:" & group & "-" & region.
    Dim GrpRgn As String = "GR:" & Groupcode & "-" & Regioncode


    If IsNothing(PaintDisc) = False Then
      If IsNothing(PaintDisc.Buckets) = False Then
        For Each obucket In PaintDisc.Buckets
          ' Buckets with "|" in their name belong to GetDiscountBucketListGeneric, so this method
          ' skips them.
          If obucket.Name.Contains("|") = False Then
            If obucket.Name.ToUpper.Contains(ICCcodestr) Then
              ' All four key branches apply the same rule: the first date-valid match is taken,
              ' and a later one replaces it only with a strictly higher DiscountPercent. Ties
              ' therefore keep the earlier bucket, and buckets with expired dates are never
              ' selected.
              If IsNothing(selectedBucket) Then
                If isBucketDateValid(obucket) Then
                  selectedBucket = obucket
                End If
              Else
                If obucket.DiscountPercent > selectedBucket.DiscountPercent Then
                  If isBucketDateValid(obucket) Then
                    selectedBucket = obucket
                  End If
                End If
              End If
            ElseIf obucket.Name.ToUpper.Contains(Groupcodestr) Then
              If IsNothing(selectedBucket) Then
                If isBucketDateValid(obucket) Then
                  selectedBucket = obucket
                End If
              Else
                If obucket.DiscountPercent > selectedBucket.DiscountPercent Then
                  If isBucketDateValid(obucket) Then
                    selectedBucket = obucket
                  End If
                End If
              End If
            ElseIf obucket.Name.ToUpper.Contains(Regionstr) Then
              If IsNothing(selectedBucket) Then
                If isBucketDateValid(obucket) Then
                  selectedBucket = obucket
                End If
              Else
                If obucket.DiscountPercent > selectedBucket.DiscountPercent Then
                  If isBucketDateValid(obucket) Then
                    selectedBucket = obucket
                  End If
                End If
              End If
            ElseIf obucket.Name.ToUpper.Contains(GrpRgn) Then
              If IsNothing(selectedBucket) Then
                If isBucketDateValid(obucket) Then
                  selectedBucket = obucket
                End If
              Else
                If obucket.DiscountPercent > selectedBucket.DiscountPercent Then
                  If isBucketDateValid(obucket) Then
                    selectedBucket = obucket
                  End If
                End If
              End If
            End If
          End If

        Next

      End If
    End If
    Return selectedBucket
  End Function
  ''' <summary>
  ''' Returns every date-valid bucket of the named discount whose name contains "|" and holds the
  ''' client or group code. The list is empty, never Nothing, when the discount or its buckets are
  ''' missing.
  ''' </summary>
  Private Function GetDiscountBucketListGeneric(DiscountName As String, oc As VSACommon) As List(Of ZALDETIA.CommonLibrary.DiscountBucket)
    Dim PaintDisc As ZALDETIA.CommonLibrary.DiscountInfo = Nothing
    Dim selectedBucketList As New List(Of ZALDETIA.CommonLibrary.DiscountBucket)
    For Each odiscinfo As ZALDETIA.CommonLibrary.DiscountInfo In oc.AvailableDiscountInfos
      If odiscinfo.Name.ToUpper = DiscountName.ToUpper Then
        PaintDisc = odiscinfo
        Exit For
      End If
    Next

    Dim ICCcode As String = "C:" & GetClientIntegrationID(oc)
    Dim Groupcode As String = "G:" & GetClientGroup(oc)


    If IsNothing(PaintDisc) = False Then
      If IsNothing(PaintDisc.Buckets) = False Then
        For Each obucket In PaintDisc.Buckets
          If obucket.Name.Contains("|") = True Then
            If obucket.Name.ToUpper.Contains(ICCcode) Then
              If isBucketDateValid(obucket) Then
                selectedBucketList.Add(obucket)
              End If
            ElseIf obucket.Name.ToUpper.Contains(Groupcode) Then
              If isBucketDateValid(obucket) Then
                selectedBucketList.Add(obucket)
              End If

            End If
          End If
        Next
      End If
    End If
    Return selectedBucketList
  End Function

  ''' <summary>
  ''' A bucket with both dates left at the default date value counts as open-ended and is always
  ''' valid.
  ''' </summary>
  Private Function isBucketDateValid(obuck As ZALDETIA.CommonLibrary.DiscountBucket) As Boolean
    Dim res As Boolean = False
    If obuck.StartDate = #12:00:00 AM# And obuck.EndDate = #12:00:00 AM# Then
      res = True
    Else
      ' Otherwise Today must fall within StartDate..EndDate inclusive. So a bucket with only its
      ' StartDate left at the default still needs a real EndDate on or after today.
      If obuck.StartDate <= Today And obuck.EndDate >= Today Then
        res = True
      End If
    End If
    Return res
  End Function
#End Region

#Region "Glass Price Lookup"
  ''' <summary>
  ''' Returns the glass price for a window, or 999998 when a price is expected but none is found.
  ''' </summary>
  Private Function RunGlassPricing(ow As Window) As Double
    Dim NoPriceFound, PriceFound As Boolean
    Dim GlassPrice As Double = 0
    NoPriceFound = False
    PriceFound = False
    ' Custom-glass sidelites (other than full sidelites with fixed-size decorative glass) and
    ' transoms have their own pricing routines. A zero result from either counts as no price.
    If IsSideliteWithCustomGlass(ow) And Not IsFullSideliteWithFixedSizeDecorativeGlass(ow) Then
      Dim SidelitePrice As Double = 0
      SidelitePrice = RunGlassPricingCustomSidelite(ow)
      GlassPrice += SidelitePrice
      If SidelitePrice = 0 Then
        NoPriceFound = True
      End If
    ElseIf IsTransom(ow) Then
      Dim TransomPrice As Double = 0
      TransomPrice = RunGlassPricingCustomTransom(ow)
      GlassPrice += TransomPrice
      If TransomPrice = 0 Then
        NoPriceFound = True
      End If
    Else
      Dim LookupCode As String = GenerateGlassLookupCode(ow, False)
      ' An empty lookup code skips pricing entirely and returns 0, without the no-price value.
      If LookupCode.Length > 0 Then
        ' Single quotes in the lookup code are doubled so the code stays one SQL string literal.
        ' The attribute group comes from the window's price book.
        Dim strSQL As String = "Select Attr2,attr3,attrvalue,flddesc from attributes WHERE GroupID = " & RunGlassPricingGetTableByPriceBook(ow) & " and Attr1 = '" & LookupCode.Replace("'", "''") & "'"
        Try
          Dim dtGlass As DataTable = Nothing
          FillAttributeDataset(strSQL, dtGlass)
          Dim RowCount As Integer = 0
          If dtGlass IsNot Nothing Then
            For Each drGlass As DataRow In dtGlass.Rows
              ' Column 1 (attr3) holds encoded prices, which DecodeGlassPricing turns into text
              ' before it is parsed with invariant culture.
              GlassPrice += Single.Parse(DecodeGlassPricing(drGlass(1).ToString, 1), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture.NumberFormat)
              PriceFound = True
              RowCount += 1
            Next
          End If
          ' Several matching rows are averaged, so rows priced 40 and 60 give 50.
          If RowCount > 1 Then
            GlassPrice /= RowCount
          End If
          If PriceFound = False Then
            NoPriceFound = True
          Else
            ' Entry doors add the attrvalue (column 2) of every group 571 row with the same code,
            ' on top of the averaged price.
            If ow.ProductType = ProductTypes.EntryDoor Then
              Dim strAddonSQL As String = "Select Attr2,attr3,attrvalue,flddesc from attributes WHERE GroupID = 571 and Attr1 = '" & LookupCode.Replace("'", "''") & "'"
              Dim dtAddon As DataTable = Nothing
              FillAttributeDataset(strAddonSQL, dtAddon)
              If dtAddon IsNot Nothing Then
                For Each drAddon As DataRow In dtAddon.Rows
                  GlassPrice += Single.Parse(drAddon(2).ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture.NumberFormat)
                Next
              End If
            End If
          End If
        Catch ex As Exception
          NoPriceFound = True
        End Try
      End If
    End If
    If NoPriceFound Then
      GlassPrice = 999998
    End If
    Return GlassPrice
  End Function
#End Region

#Region "New Type Of Discount Application"
  ''' <summary>
  ''' Returns True when any available discount name matches TheCode. A record that throws during
  ''' matching is ignored and the loop continues.
  ''' </summary>
  Private Function DoApplyDiscount(oC As VSACommon, TheCode As String) As Boolean
    Dim ApplyDiscount As Boolean = False
    Dim orec As ZALDETIA.CommonLibrary.NameValue.clsNamefValue

    For Each orec In oC.AvailableDiscounts
      Try

        If IsDiscountMatchCode(orec.Name, TheCode, "|") Then
          ApplyDiscount = True
        End If
      Catch ex As Exception

      End Try
    Next

    Return ApplyDiscount
  End Function
  ''' <summary>
  ''' Compares two "#"-separated grille codes segment by segment, ignoring case. A "[]" segment in
  ''' GrillCode matches anything.
  ''' </summary>
  Private Function IsGrillCodeMatch(discountGrillCode As String, GrillCode As String, Optional ByVal Separator As String = "#") As Boolean
    Dim PatternSegmentArr() As String
    Dim isMatch As Boolean = False
    PatternSegmentArr = discountGrillCode.Split(CChar(Separator))
    Dim CodeSegmentArr() As String
    Dim allMatch As Boolean
    ' A GrillCode without the separator never matches.
    If GrillCode.Contains(Separator) Then
      CodeSegmentArr = GrillCode.Split(CChar(Separator))
      If CodeSegmentArr.Length = PatternSegmentArr.Length Then
        allMatch = True

        ' Setting i past the end stops the loop at the first mismatch.
        For i As Integer = 0 To PatternSegmentArr.Length - 1
          If CodeSegmentArr(i).ToUpper <> PatternSegmentArr(i).ToUpper Then
            If CodeSegmentArr(i).ToUpper.ToUpper = "[]" Then
              'continue  true doesn not change
            Else
              allMatch = False
              i = PatternSegmentArr.Length
            End If
          End If
        Next
        If allMatch = True Then
          isMatch = True
        End If
      Else
        If discountGrillCode = "G#[]" Then
          isMatch = True
        End If
      End If
    End If
    Return isMatch
  End Function
  ''' <summary>
  ''' Tests whether a "|"-separated discount name matches an item code. Each segment of DiscountCode
  ''' must equal the same segment of DiscountName (ignoring case), and "[]" on either side acts as a
  ''' wildcard. For example, name "LD|A|[]|AP" matches code "LD|A|X". Name segments beyond the
  ''' code's length, such as a trailing field code, are not compared.
  ''' </summary>
  Private Function IsDiscountMatchCode(DiscountName As String, DiscountCode As String, Optional ByVal Separator As String = "|") As Boolean
    Dim ApplyDiscount As Boolean = False
    Try
      Dim PatternSegmentArr() As String
      PatternSegmentArr = DiscountCode.Split(CChar(Separator))

      If DiscountName.Contains(Separator) Then
        Dim CodeSegmentArr() As String
        ' If the name has fewer segments than the code, indexing past its end throws. The Catch
        ' below then leaves the result False.
        CodeSegmentArr = DiscountName.Split(CChar(Separator))

        Dim allMatch = True
        For i As Integer = 0 To PatternSegmentArr.Length - 1
          If CodeSegmentArr(i).ToUpper <> PatternSegmentArr(i).ToUpper Then
            If CodeSegmentArr(i).ToUpper.ToUpper = "[]" Then
              'continue  true doesn not change
            Else
              If PatternSegmentArr(i).ToUpper = "[]" Then
                'continue  true does not change
              ElseIf PatternSegmentArr(i).ToUpper.StartsWith("G#") Then
                If CodeSegmentArr(i).ToUpper.StartsWith("G#") Then
                  If IsGrillCodeMatch(CodeSegmentArr(i), PatternSegmentArr(i)) = False Then
                    allMatch = False
                    i = PatternSegmentArr.Length
                  End If

                Else
                  allMatch = False
                  i = PatternSegmentArr.Length
                End If
              Else
                allMatch = False
                i = PatternSegmentArr.Length
              End If
            End If
          End If
        Next

        If allMatch = True Then
          ApplyDiscount = True
        End If

      End If
    Catch ex As Exception

    End Try

    Return ApplyDiscount
  End Function
  ''' <summary>
  ''' Returns the last available discount whose name matches TheCode, because the loop does not stop
  ''' at the first hit. It returns Nothing when none match.
  ''' </summary>
  Private Function GetDiscountToApplyOn(oC As VSACommon, TheCode As String) As ZALDETIA.CommonLibrary.NameValue.clsNamefValue
    Dim theRec As ZALDETIA.CommonLibrary.NameValue.clsNamefValue = Nothing

    Dim orec As ZALDETIA.CommonLibrary.NameValue.clsNamefValue
    For Each orec In oC.AvailableDiscounts
      If IsDiscountMatchCode(orec.Name, TheCode, "|") Then
        theRec = orec
      End If
    Next
    Return theRec
  End Function
  ''' <summary>
  ''' Returns the name of the pricing modifier a discount code acts on, or an empty string when the
  ''' code type is unknown or no suitable modifier exists.
  ''' </summary>
  Private Function GetPriceModToAffect(ByRef oC As VSACommon, WindowId As Integer, theCode As String) As String
    Dim iFirstSep As Integer
    Dim PriceModName As String = ""
    Dim buildCode As String
    iFirstSep = 0
    iFirstSep = theCode.IndexOf("|")
    ' With no "|" (or a "|" at index 0), just the first character becomes the build code.
    If iFirstSep <= 0 Then
      iFirstSep = 1
    End If
    buildCode = theCode.Substring(0, iFirstSep).ToUpper

    ' Only "LD" codes are handled. They prefer the per-unit modifier "Unit <WID> Lite Price" and
    ' fall back to the shared "Lite Price".
    Select Case buildCode
      Case "LD"
        If IsNothing(oC.PricingModifiers("Unit " & WindowId.ToString & " Lite Price")) = False Then
          PriceModName = "Unit " & WindowId.ToString & " Lite Price"
        Else
          If IsNothing(oC.PricingModifiers("Lite Price")) = False Then
            PriceModName = "Lite Price"
          End If
        End If


    End Select
    Return PriceModName
  End Function
  ''' <summary>
  ''' Adds or overwrites a negative "&lt;modifier&gt; Discount" pricing modifier for each window
  ''' whose generated code matches an available discount.
  ''' </summary>
  Private Sub ApplyCustomDiscounts(oC As VSACommon)
    If IsNothing(oC.Windows) = False Then
      For Each ow As Window In oC.Windows
        Dim endcode As String = GenerateGlassDiscountLookupCode(ow)
        If endcode <> "" Then
          If DoApplyDiscount(oC, endcode) Then
            Try
              Dim fieldName As String
              Dim Lastsep As Integer
              Dim orec As ZALDETIA.CommonLibrary.NameValue.clsNamefValue = GetDiscountToApplyOn(oC, endcode)

              If IsNothing(orec) = False Then
                fieldName = ""
                Lastsep = orec.Name.LastIndexOf("|")
                ' The text after the last "|" is a two-letter field code. The first letter decides
                ' whether the discount applies, and the second decides how the amount is computed.
                fieldName = orec.Name.Substring(Lastsep + 1)
                If fieldName.Length = 2 Then
                  Dim applyToItem As Boolean = False
                  ' The letter P applies the discount only to preferred selections, L, C and S
                  ' test the order's classification, and A always applies. Any other letter
                  ' applies nothing.
                  Select Case fieldName.Substring(0, 1).ToUpper
                    Case "P"
                      If IsPreferedSelection(ow) Then
                        applyToItem = True
                      End If
                    Case "L"
                      applyToItem = isLowDef(oC)
                    Case "C"
                      applyToItem = isCommodity(oC)
                    Case "S"
                      applyToItem = isSpecialOrder(oC)
                    Case "A"
                      applyToItem = True
                  End Select
                  If applyToItem = True Then
                    Dim PriceModName As String = GetPriceModToAffect(oC, ow.WID, endcode)
                    If PriceModName <> "" Then
                      Dim DSCtamt As Double = 0
                      Dim oCustDisc As New ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible
                      ' A field code ending in "P" treats the discount value as a fraction of the
                      ' target modifier, so a modifier of 200 with value 0.1 gives 20. Otherwise
                      ' the value is charged per glass, for example 15 × 3 glasses = 45, or
                      ' charged once when there is no glass.
                      If fieldName.EndsWith("P") Then
                        If IsNothing(oC.PricingModifiers(PriceModName)) = False Then
                          DSCtamt = oC.PricingModifiers(PriceModName).ValueD * orec.Value
                        End If
                      Else
                        If ow.glass.Count >= 1 Then
                          DSCtamt = orec.Value * ow.glass.Count
                        Else
                          DSCtamt = orec.Value
                        End If
                      End If
                      ' The amount is rounded to cents with banker's rounding and negated, so that
                      ' it lowers the price.
                      DSCtamt = 0 - Decimal.Round(CDec(DSCtamt), 2, MidpointRounding.ToEven)
                      oCustDisc.Name = PriceModName & " Discount"
                      oCustDisc.ValueD = DSCtamt
                      oCustDisc.Custom = True
                      ' An existing modifier of the same name is overwritten rather than added to.
                      ' Windows that fall back to the shared "Lite Price" therefore end up with
                      ' only the last window's discount.
                      If IsNothing(oC.PricingModifiers(oCustDisc.Name)) = False Then
                        oC.PricingModifiers(oCustDisc.Name).ValueD = DSCtamt
                      Else
                        oC.PricingModifiers.Add(oCustDisc)
                      End If

                    End If
                  End If
                End If
              End If

            Catch ex As Exception

            End Try

          End If
        End If
      Next
    End If

  End Sub
#End Region

#Region "New Type Of Slide Discount"
  ''' <summary>
  ''' Turns "G|" discount records into a "Grille Price Discount" modifier for slider orders. Segment
  ''' 1 must equal the series short code, segment 2 must pass code validation and segments 3–4 (read
  ''' with Val, where non-numeric gives 0) must pass grille validation.
  ''' </summary>
  Private Sub Apply_Grille_Custom_Discount(oC As VSACommon)
    For Each orec As ZALDETIA.CommonLibrary.NameValue.clsNamefValue In oC.AvailableDiscounts
      If orec.Name.ToUpper.StartsWith("G|") Then
        ''That is the right record to be altered into a different discount
        Dim ArrFldCodes() = orec.Name.Split("|")
        Dim codeAmt As Single = 0
        Dim PriceModIdx As Integer = 0
        If ArrFldCodes(1) = SliderDiscountGetSeriesShortCode(oC) Then
          'Changed here so we can analyze it better
          If Slider_code_validation(oC, ArrFldCodes(2)) = True AndAlso Slider_Validate_Grills(oC, Val(ArrFldCodes(3)), Val(ArrFldCodes(4))) = True Then
            ' Nothing is applied unless a "GRILLE PRICE" modifier exists, because
            ' FindPriceModIndex returns a negative index when it finds none.
            PriceModIdx = FindPriceModIndex(oC, "GRILLE PRICE", PriceModIdx)
            If PriceModIdx >= 0 Then
              Dim ChargeAmt As Double = 0
              ' A last segment ending in "P" means a fraction of the grille price; otherwise the
              ' record value is used as a flat amount.
              If ArrFldCodes(ArrFldCodes.Length - 1).ToUpper.EndsWith("P") Then 'The user wants to make a precentage of a given pricemod
                If IsNothing(oC.PricingModifiers(PriceModIdx)) = False Then
                  ChargeAmt = oC.PricingModifiers(PriceModIdx).ValueD * orec.Value
                End If
              Else
                ChargeAmt = orec.Value
              End If
              ' Unlike the window discounts, this amount is rounded to whole units before it is
              ' negated.
              ChargeAmt = 0 - Decimal.Round(CDec(ChargeAmt), 0, MidpointRounding.ToEven)
              ' codeAmt starts at 0 for every record, so it holds only this record's amount.
              codeAmt += ChargeAmt
              Dim newPriceMod As ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible
              Dim isGrillDiscount As Integer = FindPriceModIndex(oC, "Grille Price Discount", 0)
              If isGrillDiscount >= 0 Then
                ' Since discounts are negative, keeping the smaller value keeps the largest
                ' discount across records. For example, an existing −10 with a new −25 becomes
                ' −25, while a new −5 leaves −10.
                If oC.PricingModifiers(isGrillDiscount).Value > codeAmt Then
                  oC.PricingModifiers(isGrillDiscount).Value = codeAmt
                End If
              Else
                newPriceMod = New ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible
                newPriceMod.Name = "Grille Price Discount"
                newPriceMod.Value = codeAmt
                oC.PricingModifiers.Add(newPriceMod)
              End If
            End If
          End If
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Turns "E|" discount records into an "Interior Frame Extension Discount" modifier, using the
  ''' same segment layout and rounding as the grille discount. Segments 3–4 are passed to the
  ''' extension validation as text.
  ''' </summary>
  Private Sub Apply_Extension_Custom_Discount(oc As VSACommon)
    For Each orec As ZALDETIA.CommonLibrary.NameValue.clsNamefValue In oc.AvailableDiscounts
      If orec.Name.ToUpper.StartsWith("E|") Then
        ''That is the right record to be altered into a different discount
        Dim ArrFldCodes() = orec.Name.Split("|")
        Dim codeAmt As Single = 0
        Dim PriceModIdx As Integer = 0
        If ArrFldCodes(1) = SliderDiscountGetSeriesShortCode(oc) Then
          'Changed here so we can analyze it better
          If Slider_code_validation(oc, ArrFldCodes(2)) = True _
          AndAlso Slider_Validate_Extensions(oc, ArrFldCodes(3), ArrFldCodes(4)) = True Then
            ' The record applies only when an "INTERIOR FRAME EXTENSION" modifier is found to base
            ' the charge on.
            PriceModIdx = FindPriceModIndex(oc, "Interior Frame Extension".ToUpper, PriceModIdx)
            If PriceModIdx >= 0 Then
              Dim ChargeAmt As Double = 0
              If ArrFldCodes(ArrFldCodes.Length - 1).ToUpper.EndsWith("P") Then 'The user wants to make a precentage of a given pricemod
                If IsNothing(oc.PricingModifiers(PriceModIdx)) = False Then
                  ChargeAmt = oc.PricingModifiers(PriceModIdx).ValueD * orec.Value
                End If
              Else
                ChargeAmt = orec.Value
              End If
              ChargeAmt = 0 - Decimal.Round(CDec(ChargeAmt), 0, MidpointRounding.ToEven)
              codeAmt += ChargeAmt
              Dim newPriceMod As ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible
              Dim isExtDiscount As Integer = FindPriceModIndex(oc, "Interior Frame Extension Discount", 0)
              If isExtDiscount >= 0 Then
                ' As with grilles, only a larger (more negative) discount replaces an existing
                ' one, so the best matching record wins.
                If oc.PricingModifiers(isExtDiscount).Value > codeAmt Then
                  oc.PricingModifiers(isExtDiscount).Value = codeAmt
                End If
              Else
                newPriceMod = New ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible
                newPriceMod.Name = "Interior Frame Extension Discount"
                newPriceMod.Value = codeAmt
                oc.PricingModifiers.Add(newPriceMod)
              End If
            End If
          End If
        End If
      End If
    Next
  End Sub
#End Region

End Class
