' Supplies the bill-of-materials script with dimension drawing, point ordering and glass lookup
' helpers, and with a final validation pass over the generated material lists. GenerateBOM runs
' the base generation first. It then walks the project-level list and each unit's list, recursing
' through nested assemblies so no part keeps a null ID. Grille reporting builds one assembly per
' glass and grille location, sums bar length times quantity over the parsed bars, and attaches
' that total to the unit's list. The glass width and height helpers read instructions from the
' shared current assembly, while the shape and type helpers read the unit's question answers or a
' database table.
Imports WeltaRia
Imports System.Convert

Imports System.Drawing
Imports DorroTo.RenderControl.Primes
Imports System.Runtime.Serialization.Formatters.Binary
Imports ZALDETIA.Widgets
Imports DorroTo.RenderControl
Imports WeltaRia.SpacerShapes

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Returns a layer holding a single dimension line drawn parallel to the measured points. When
    ''' DimText is empty the label is the computed distance. The label is always drawn at size 10 in
    ''' white Arial, whatever TextHeight holds.
    ''' </summary>
    Private Function DrawDimension(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal DimOffset As Single, _
ByVal DimOrientation As DimOrient, ByVal TextHeight As Single, ByVal RoundOutput As Boolean, Optional ByVal DimText As String = "", Optional ByVal ShowLines As Boolean = True) As LayerContainer
        Dim retLayer As New LayerContainer("x")
        Dim OffsetSeg As WeltaRia.LineSegment
        Dim LineOrientation As DimensionOrientation
        If Len(DimText) <= 0 Then
            Dim templen As Single
            templen = Math.Sqrt((StartX - EndX) ^ 2 + (StartY - EndY) ^ 2)
            If RoundOutput Then
                ' Snaps to the nearest sixteenth, e.g. 10.03 / 0.0625 = 160.48, CLng gives 160,
                ' and 160 × 0.0625 = 10.
                templen = CLng(templen / 0.0625) * 0.0625
            End If
            templen = Math.Round(templen, 4)

            ' InStr works on the number's string form, so this tests for a fractional part. With
            ' more than three decimals the string is cut after the third digit, which truncates
            ' rather than rounds: 3.14159 becomes 3.1416 after the four-place round, then "3.141".
            If InStr(templen, ".") > 0 Then
                Dim newstring As String = Mid(CStr(templen), InStr(CStr(templen), ".") + 1)

                If Len(newstring) > 3 Then
                    templen = CSng(Mid(CStr(templen), 1, InStr(CStr(templen), ".") + 3))
                Else
                    templen = Math.Round(templen, 3)
                End If
            Else
                ' No period in the string means there is no fractional part, so this rounding
                ' leaves the value unchanged.
                templen = Math.Round(templen, 0)
            End If

            DimText = CStr(templen)
        End If

        ' Maps the caller's orientation onto the drawing library's enum; any other value leaves
        ' LineOrientation at that enum's default value.
        Select Case DimOrientation
            Case DimOrient.Aligned
                LineOrientation = DimensionOrientation.Angle
            Case DimOrient.Horizontal
                LineOrientation = DimensionOrientation.Horizontal
            Case DimOrient.Vertical
                LineOrientation = DimensionOrientation.Vertical
        End Select
        OffsetSeg = New WeltaRia.LineSegment()
        OffsetSeg.StartX = StartX
        OffsetSeg.StartY = StartY
        OffsetSeg.EndX = EndX
        OffsetSeg.EndY = EndY
        ' The line is drawn along the shifted segment returned by OffsetLine, while the label
        ' still reflects the distance between the original points.
        OffsetSeg = SharedLibrary.CalcComLengthHelpers.OffsetLine(OffsetSeg, DimOffset)
        retLayer.AddPrime(New DrawDimensionLine(OffsetSeg.StartX, OffsetSeg.StartY, OffsetSeg.EndX, OffsetSeg.EndY, 0, DimText, 10, Color.White, "Arial", 0, LineOrientation, ShowLines))
        Return retLayer
    End Function
    ''' <summary>
    ''' Orders points outward from PointA(0) by straight-line distance (Aligned), X offset
    ''' (Horizontal) or Y offset (Vertical). Each pass picks the nearest candidate beyond the last
    ''' accepted distance. Only points with positive X and Y qualify, and points at zero or negative
    ''' offset are never picked. E.g. Horizontal with (1,1),(5,1),(3,1) yields (1,1),(3,1),(5,1).
    ''' </summary>
    Public Function SortPoints(ByVal PointA() As Point, ByVal Orient As DimOrient) As Point()

        Dim CurrentDist As Double
        Dim i As Integer
        Dim CheckDist As Double
        Dim OutPoints(0) As Point
        OutPoints(0) = PointA(0)
        CheckDist = 0
        Dim templen As Double

        ' One pass runs per remaining input point, so at most that many points are appended; a
        ' pass that finds no candidate adds nothing.
        For p As Integer = 1 To UBound(PointA)
            CurrentDist = 0
            Dim newpoint As Point = Nothing
            For i = 1 To UBound(PointA)
                If PointA(i).X > 0 And PointA(i).Y > 0 Then
                    Select Case Orient
                        Case DimOrient.Aligned
                            templen = Math.Sqrt((OutPoints(0).X - PointA(i).X) ^ 2 + (OutPoints(0).Y - PointA(i).Y) ^ 2)
                        Case DimOrient.Horizontal
                            templen = PointA(i).X - OutPoints(0).X
                        Case DimOrient.Vertical
                            templen = PointA(i).Y - OutPoints(0).Y
                    End Select
                    ' CurrentDist = 0 means no candidate is held yet in this pass. Requiring
                    ' templen > CheckDist keeps the output strictly increasing, so a second point
                    ' at an already accepted distance is dropped.
                    If templen > CheckDist And (CurrentDist = 0 Or templen < CurrentDist) Then
                        newpoint = PointA(i)
                        CurrentDist = templen
                    End If
                End If
            Next
            If newpoint IsNot Nothing Then
                ReDim Preserve OutPoints(UBound(OutPoints) + 1)
                OutPoints(UBound(OutPoints)) = newpoint
                Select Case Orient
                    Case DimOrient.Aligned
                        ' The accepted point's distance becomes the lower bound for the next pass.
                        CheckDist = Math.Sqrt((OutPoints(0).X - newpoint.X) ^ 2 + (OutPoints(0).Y - newpoint.Y) ^ 2)
                    Case DimOrient.Horizontal
                        CheckDist = newpoint.X - OutPoints(0).X
                    Case DimOrient.Vertical
                        CheckDist = newpoint.Y - OutPoints(0).Y
                End Select

            End If
        Next
        Return OutPoints
    End Function

    ''' <summary>
    ''' Adds one grille assembly to the unit's multilevel list, named for the grille location. The
    ''' name is prefixed with the glass's standard location only when the unit has more than one
    ''' glass. The total bar length is recorded as an instruction.
    ''' </summary>
    Private Sub ReportGrilles(ByRef oW As WeltaRia.Window, ByVal oGlass As WeltaRia.Glass, ByVal GlassNum As Integer, _
                                     ByVal GBBom As GrilleBarBom(), ByVal SurroundBom As GrilleBarBom(), ByVal GrilleLocation As GATypes, ByVal GrilleSettings As GrilleBOMSettings)
        Dim oAssembly As ZALDETIA.CommonLibrary.MultilevelBom
        Dim bLocalDebug As Boolean = True

        Dim oGlassLocation As SharedLibrary.GlassLocations = SharedLibrary.GetStandardGlassLocation(oW, oGlass)

        ' Nothing is added when the settings report no grilles.
        If (GrilleSettings.HasGrilles) Then
            Select Case GrilleLocation
                Case GATypes.Interior
                    If oW.glass.Count > 1 Then
                        oAssembly = New ZALDETIA.CommonLibrary.MultilevelBom(oGlassLocation.ToString & " Interior Grilles", 1, CommonLibrary.BomAssemblyTypes.Grill)
                    Else
                        oAssembly = New ZALDETIA.CommonLibrary.MultilevelBom("Interior Grilles", 1, CommonLibrary.BomAssemblyTypes.Grill)
                    End If
                Case GATypes.Exterior
                    If oW.glass.Count > 1 Then
                        oAssembly = New ZALDETIA.CommonLibrary.MultilevelBom(oGlassLocation.ToString & " Exterior Grilles", 1, CommonLibrary.BomAssemblyTypes.ExteriorGrill)
                    Else
                        oAssembly = New ZALDETIA.CommonLibrary.MultilevelBom("Exterior Grilles", 1, CommonLibrary.BomAssemblyTypes.ExteriorGrill)
                    End If
                Case GATypes.Internal
                    If oW.glass.Count > 1 Then
                        ' Internal grilles are created without an assembly type argument, unlike
                        ' the interior and exterior cases.
                        oAssembly = New ZALDETIA.CommonLibrary.MultilevelBom(oGlassLocation.ToString & " Internal Grilles", 1)
                    Else
                        oAssembly = New ZALDETIA.CommonLibrary.MultilevelBom("Internal Grilles", 1)
                    End If
            End Select

            Dim oGBBom() As GrilleBarBom = GBBom
            Dim sortedList As List(Of GrilleBarBom) = New List(Of GrilleBarBom)
            ' The list returned by ParseGrilleBars replaces the empty one created above and is the
            ' only source for the total.
            sortedList = ParseGrilleBars(oW, GBBom, GrilleSettings, sortedList, oGlass)
            Dim TotalLength As Single = 0

            ' The total is length times quantity summed over bars with positive quantity, e.g. 24
            ' × 2 + 18 × 3 = 102. Bars with zero or negative quantity add nothing.
            For Each grBarBom As GrilleBarBom In sortedList
                If grBarBom.Quantity > 0 Then
                    TotalLength = TotalLength + (grBarBom.Length * grBarBom.Quantity)
                End If
            Next
            ' A GrilleLocation outside the three handled cases leaves oAssembly unset, so nothing
            ' is recorded for it.
            If oAssembly IsNot Nothing Then
                oAssembly.AddMultiLevelInstruction("GetGrillBarTotalQuantity", CStr(TotalLength))
                oW.MultiLevelBOM.Add(oAssembly)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Only when both the grille application and the pattern exist, copies the unit's bar thickness
    ''' into every interior width and stem field. It also marks interior grilles as present and
    ''' glass-based and sets the parse mode. Otherwise Settings is left as passed in.
    ''' </summary>
    Private Sub GetGrilleAppSettings(oWindow As Window, oGlass As Glass, ByRef Settings As UnitsGrillesSettings)
        If Not oWindow.Grilleapp Is Nothing And Not oWindow.Grillepattern Is Nothing Then
            Settings.InteriorGrilles.Bar_Width_4_Length_Calc = oWindow.Grilleapp.BarThickness
            Settings.InteriorGrilles.Bar_Width_4_Length_Calc_at_T_Intersection = oWindow.Grilleapp.BarThickness
            Settings.InteriorGrilles.BarThickness = oWindow.Grilleapp.BarThickness
            Settings.InteriorGrilles.Glass_Based = True
            Settings.InteriorGrilles.HasGrilles = True
            Settings.InteriorGrilles.Stem_Thickness_T_Intersection = oWindow.Grilleapp.BarThickness
            Settings.InteriorGrilles.Stem_Thickness_X_Intersection = oWindow.Grilleapp.BarThickness
            Settings.InteriorGrilles.ParseSettings = ParseSettings.ExtendHorizontalThruVertical
        End If
    End Sub

    ''' <summary>
    ''' After base generation, the project-level list and then each unit's list are swept so every
    ''' part ends with a non-null ID.
    ''' </summary>
    Public Overrides Sub GenerateBOM(ByVal SourceCommon As WeltaRia.MIREVELCommon)
        MyBase.GenerateBOM(SourceCommon)

        validatePartID(SourceCommon.MultiLevelBOM)
        For Each unit As AWindow In SourceCommon.Windows
            validatePartID(unit.MultiLevelBOM)
        Next
    End Sub

    Private Sub validatePartID(ByVal alMLB As ZALDETIA.CommonLibrary.MultilevelBomList)
        For Each oMLB As ZALDETIA.CommonLibrary.MultilevelBom In alMLB
            validatePartID(oMLB)
        Next
    End Sub

    ''' <summary>
    ''' Recurses depth first through nested assemblies. A null ID becomes the literal text
    ''' "Nothing"; an empty-string ID is left as is.
    ''' </summary>
    Private Sub validatePartID(ByVal oMLB As ZALDETIA.CommonLibrary.MultilevelBom)
        For Each oPart As ZALDETIA.CommonLibrary.MultilevelBomPart In oMLB.Parts
            If oPart.ID Is Nothing Then
                oPart.ID = "Nothing"
            End If
        Next
        For Each innerMLB As ZALDETIA.CommonLibrary.MultilevelBom In oMLB
            validatePartID(innerMLB)
        Next
    End Sub

    ''' <summary>
    ''' ow is only checked for null; the value comes from the shared current assembly's
    ''' instructions. If several instructions carry the name, the last one wins. Any exception, such
    ''' as a missing assembly or a value that won't convert to Single, yields 0.
    ''' </summary>
    Private Function GetGlassWidth(ByVal ow As Window) As Single
        Dim returnval As Single = 0

        Try
            If Not ow Is Nothing Then
                For Each inst As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                    If inst.Name = "Glass Width" Then
                        returnval = inst.Value
                    End If
                Next
            End If
        Catch ex As Exception
            Return 0
        End Try

        Return returnval

    End Function
    ''' <summary>
    ''' Follows the same rules as GetGlassWidth, reading the "Glass Height" instruction instead.
    ''' </summary>
    Private Function GetGlassHeight(ByVal ow As Window) As Single
        Dim returnval As Single = 0

        Try
            If Not ow Is Nothing Then
                For Each inst As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                    If inst.Name = "Glass Height" Then
                        returnval = inst.Value
                    End If
                Next
            End If
        Catch ex As Exception
            Return 0
        End Try

        Return returnval

    End Function
    ''' <summary>
    ''' Starts from "Rectangle" and keeps it whenever the product type or the answers give no match.
    ''' </summary>
    Private Function GetGlassShape(ByVal ow As Window) As String
        Dim gShape As String = "Rectangle"

        If ow.ProductType = ProductTypes.PK Then
            If Not ow Is Nothing Then
                If Not ow.glass Is Nothing Then
                    If ow.glass.Count > 0 Then
                        Dim i As Integer
                        ' Every glass is visited, so the result comes from the last non-null
                        ' glass. Its enum name is the lookup key into the attributes table.
                        For i = 0 To ow.glass.Count - 1
                            If Not ow.glass(i) Is Nothing Then
                                gShape = (ow.glass(i).GlassShape).ToString

                                ' Single quotes in the shape name are doubled so the name stays
                                ' inside the SQL string literal.
                                Dim sql As String = "select attr2 from attributes where groupID = 402 and  attr1 = '" & Replace(gShape, "'", "''") & "'"
                                Dim retval As String = gShape
                                Try
                                    Dim pda As New PKDataAccess(CType(Me, AVSAPKLibrary))

                                    Dim dt As DataTable = Nothing
                                    Dim ds As DataSet = pda.ExecuteQuery(sql)
                                    If Not ds Is Nothing Then
                                        If ds.Tables.Count > 0 Then
                                            dt = ds.Tables(0)
                                        End If
                                    End If
                                    If Not dt Is Nothing Then
                                        ' When rows come back, the first column of the last row
                                        ' replaces the shape; no rows leave the enum name in
                                        ' place. Data access errors are swallowed, keeping gShape
                                        ' at whatever it held.
                                        For Each dr As DataRow In dt.Rows
                                            retval = dr(0).ToString
                                            gShape = retval
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    End If
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.siteline Then
            Dim glpnl_Op_Venting_Que As Question
            Dim fosql As Question
            If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
                glpnl_Op_Venting_Que = ow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting")

                ' A "Direct Set Sidelite" venting answer forces Rectangle; any other answer falls
                ' through to the sidelite glass-size question.
                If Not ow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") Is Nothing AndAlso glpnl_Op_Venting_Que.CurrentAnswerBackendName = "Direct Set Sidelite" Then
                    gShape = "Rectangle"
                Else
                    Dim glpnl_obj As WeltaRia.QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)

                    If Not glpnl_obj Is Nothing Then
                        fosql = glpnl_obj.Questions(qSIDELITEGLASSSIZE)
                        If Not fosql Is Nothing Then
                            Dim sizeAnswer As String = fosql.CurrentAnswerBackendName.ToUpper
                            If Not sizeAnswer Is Nothing Then
                                ' The answer is uppercased first, so matching ignores case. Checks
                                ' run in this order, so an answer containing both ROUND TOP and
                                ' ARCH maps to Extended Half Round.
                                If sizeAnswer.Contains("ROUND TOP") Then
                                    gShape = "Extended Half Round"
                                ElseIf sizeAnswer.Contains("OVAL") Then
                                    gShape = "Full Oval"
                                ElseIf sizeAnswer.Contains("HALF MOON") Then
                                    gShape = "Half Round"
                                ElseIf sizeAnswer.Contains("CAMBER TOP") Then
                                    gShape = "Extended Eyebrow"
                                ElseIf sizeAnswer.Contains("ARCH") Then
                                    gShape = "Extended Quarter Eyebrow"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.storefrontdoor Or ow.ProductType = ProductTypes.frenchdoor Or ow.ProductType = ProductTypes.specialtydoor Or ow.ProductType = ProductTypes.stacker Or ow.ProductType = ProductTypes.industrystackingdoor Or ow.ProductType = ProductTypes.leaddoor Then
            ' The listed door-type products use the same keyword order as sidelites, but read the
            ' door panel group's glass-size question.
            Dim glpnl_obj As WeltaRia.QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not glpnl_obj Is Nothing Then
                Dim fosql As Question = glpnl_obj.Questions(qDOORPANELGLASSSIZE)
                If Not fosql Is Nothing Then
                    Dim sizeAnswer As String = fosql.CurrentAnswerBackendName.ToUpper
                    If Not sizeAnswer Is Nothing Then
                        If sizeAnswer.Contains("ROUND TOP") Then
                            gShape = "Extended Half Round"
                        ElseIf sizeAnswer.Contains("OVAL") Then
                            gShape = "Full Oval"
                        ElseIf sizeAnswer.Contains("HALF MOON") Then
                            gShape = "Half Round"
                        ElseIf sizeAnswer.Contains("CAMBER TOP") Then
                            gShape = "Extended Eyebrow"
                        ElseIf sizeAnswer.Contains("ARCH") Then
                            gShape = "Extended Quarter Eyebrow"
                        End If
                    End If
                End If
            End If
        End If
        Return gShape
    End Function

    ''' <summary>
    ''' Returns the standard glazing answer's backend name from the sidelite panel for siteline
    ''' units, and from the door panel for every other product type. A bare "Niagara" is widened to
    ''' "Niagara Horizontal". The result is an empty string when the group or question is missing.
    ''' </summary>
    Private Function GetGlassType(ByVal ow As Window) As String
        Dim sReturn As String = ""
        If ow.ProductType = ProductTypes.siteline Then
            Dim glpnl_obj As WeltaRia.QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            If Not glpnl_obj Is Nothing Then
                Dim fosql As Question = glpnl_obj.Questions("Sidelite Standard Glazing Type")

                If Not fosql Is Nothing Then
                    sReturn = fosql.CurrentAnswer.BackendName

                    If sReturn = "Niagara" Then
                        sReturn = "Niagara Horizontal"
                    End If
                End If
            End If
        Else
            Dim glpnl_obj As WeltaRia.QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not glpnl_obj Is Nothing Then
                Dim fosql As Question = glpnl_obj.Questions("Standard Glazing Type")

                If Not fosql Is Nothing Then
                    sReturn = fosql.CurrentAnswer.BackendName
                    If sReturn = "Niagara" Then
                        sReturn = "Niagara Horizontal"
                    End If
                End If
            End If
        End If
        Return sReturn

    End Function

End Class
