' Builds brickmould tables and works out the sill geometry for entrance doors, as part of
' BrickmouldDimensionCalculator. Six builder functions each return a new list of named
' BrickMouldEnum entries that share one naming scheme, so an entry picked from one table can be
' swapped for the entry of the same name in another. OffSet_Bm_On_Horn does this swap with table 3
' for inswing standard sills. GetJambDepthForBM supplies the jamb depth used by
' IsBMOnHornSittingOnExtension and by the sill height calculation, which also calls
' IsBMOnHornSittingOnExtension. adjustForSpecialCases then raises the chosen entry's width and
' height add-ons from the frame and hardware answers on the window.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.WindowClassLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Constants"

    '*****Constants for Category names in Outswing Door******

    '*****Constants for Question  names in Outswing Door******

#End Region

#Region "Entrance Door"

    ''' <summary>
    ''' Table 2 has thirteen entries, each with a name and four numbers. The last two numbers are
    ''' zero throughout. Rows whose names differ only in PVC versus capped wood share values, for
    ''' example 2.625 and 0.5 for all three PVC Ext Sill rows.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_buildBMList_2() As Object
        Try
            ' A new list is built on every call, so callers may change or replace entries without
            ' affecting later calls.
            Dim BMList As New List(Of BrickMouldEnum)
            BMList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 2.625, 0.5, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 2.625, 0.5, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 2.625, 0.5, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 2.125, 0.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 2.125, 0.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.625, 0.5625, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.625, 0.5625, 0, 0))
            BMList.Add(New BrickMouldEnum("2"" Wood Brickmould", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 3.125, 0.8125, 0, 0))
            Return BMList
        Catch ex As Exception
            ' On any exception the caller gets an empty list rather than an error. Code that looks
            ' up a name in it then finds no match.
            Return New List(Of BrickMouldEnum)
        End Try

    End Function

    ''' <summary>
    ''' Table 3 is the table OffSet_Bm_On_Horn reads for inswing doors on a STANDARD sill. Unlike
    ''' table 2, the wood rows carry 0.5 and 0.25 in the last two numbers, while the PVC and shape
    ''' rows keep zeros there.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_buildBMList_3() As Object
        Try
            Dim BMList As New List(Of BrickMouldEnum)
            BMList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.75, 0.6875, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.75, 0.6875, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.75, 0.6875, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.625, 0.875, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.625, 0.875, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.125, 0.875, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.125, 0.875, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.625, 1.375, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.625, 1.375, 0.5, 0.25))
            ' The shape row holds 2.5, 1.25, 0, 0 in every table in this file, so swapping tables
            ' never changes it.
            BMList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.625, 1.375, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.625, 1.375, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 2.625, 1.375, 0.5, 0.25))
            Return BMList
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try


    End Function

    ''' <summary>
    ''' Table 4 has the same names and first numbers as table 3 but smaller second values, for
    ''' example 0.25 instead of 0.875 for the 1 1/2 inch wood rows.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_buildBMList_4() As Object
        Try
            Dim BMList As New List(Of BrickMouldEnum)
            BMList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.75, 0.375, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.75, 0.375, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.75, 0.375, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.625, 0.25, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.625, 0.25, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.125, 0.5, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.125, 0.5, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.625, 0.75, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.625, 0.75, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.625, 0.75, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.625, 0.75, 0.5, 0.25))
            ' Here the textured row keeps 0.375 while the other 2 inch rows use 0.75, so it does
            ' not follow its neighbours.
            BMList.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 2.625, 0.375, 0.5, 0.25))
            Return BMList
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try

    End Function

    ''' <summary>
    ''' Table 5 has the same layout as tables 3 and 4, with another set of second values, such as
    ''' 1.0625 for the Ext Sill 1 1/4 wood rows.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_buildBMList_5() As Object
        Try
            Dim BMList As New List(Of BrickMouldEnum)
            BMList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.75, 0.875, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.75, 0.875, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.75, 0.875, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.625, 0.8125, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.625, 0.8125, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.625, 1.3125, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.625, 1.3125, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.625, 1.3125, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.625, 1.3125, 0.5, 0.25))
            BMList.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 2.625, 0.375, 0.5, 0.25))
            Return BMList
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try

    End Function

    ''' <summary>
    ''' In table 6 the second value is exactly half the first in each row (2.625 to 1.3125, 2.125 to
    ''' 1.0625, 3.125 to 1.5625), and the last two numbers are zero.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_buildBMList_6() As Object
        Try
            Dim BMList As New List(Of BrickMouldEnum)
            BMList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 2.125, 1.0625, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 2.125, 1.0625, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("2"" Wood Brickmould", 3.125, 1.5625, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 3.125, 1.5625, 0, 0))
            BMList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 3.125, 1.5625, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 3.125, 1.5625, 0, 0))
            BMList.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 3.125, 1.5625, 0, 0))
            Return BMList
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try

    End Function

    ''' <summary>
    ''' Table 7 has eleven entries. It leaves out the two Ext Sill 1 1/4 wood rows, so a name lookup
    ''' for either of them finds nothing here.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_buildBMList_7() As Object
        Try
            Dim BMList As New List(Of BrickMouldEnum)
            BMList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 2.625, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 2.625, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 2.625, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 2.125, 0.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 2.125, 0.3125, 0, 0))
            BMList.Add(New BrickMouldEnum("2"" Wood Brickmould", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 3.125, 0.8125, 0, 0))
            BMList.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 3.125, 0.8125, 0, 0))
            Return BMList
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try

    End Function

    ''' <summary>
    ''' Changes the add-ons of the entry it is given and returns that same entry. Up to one width
    ''' change and one height change can apply.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_adjustForSpecialCases(ByVal SelectedBM As BrickMouldEnum, ByVal ow As Window, ByVal IsOutswing As Boolean) As Object
        Try
            'This function adjusting special cases based on condition
            If (IsOutswing) Then
                ' The literals below are upper-cased before Contains, so a match only happens when
                ' the backend answer holds the upper-case form of one of the three PVC names.
                Dim BrickMoudOrNailFin As String = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN)
                ' All three conditions must hold: a PVC brickmould or nail fin answer, a hinge
                ' type containing SPRING, and a base product that is an entrance door. Only then
                ' is 0.25 added to the width add-on. For example, a WidthAddon of 0 becomes 0.25.
                If ((BrickMoudOrNailFin.Contains("PVC Brickmould, Ext Sill 1 1/4".ToUpper) Or BrickMoudOrNailFin.Contains("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4".ToUpper) Or BrickMoudOrNailFin.Contains("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4".ToUpper)) AndAlso (CSSharedFunctions.GetAnswerBackendName(ow, qgHARDWARE, qHARDWARE__HINGE_TYPE).Contains("SPRING")) AndAlso (ow.BaseProductType = ProductTypes.EntranceDoor)) Then
                    SelectedBM.WidthAddon = SelectedBM.WidthAddon + 0.25
                End If
            End If

            ' The sill type is compared by exact equality with an upper-case literal. A
            ' differently cased answer skips this block.
            If CSSharedFunctions.GetAnswerBackendNameBaseProduct(ow, qgFRAME, qFRAME__SILL_TYPE) = "LOW PROFILE SILL" Then
                'adjust bm end based on measured jamb depth
                Dim JambDepth As Single = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__JAMB_WIDTH)
                ' When the jamb width answer is negative, the custom overall jamb width answer is
                ' used in its place.
                If (JambDepth < 0) Then JambDepth = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)

                ' The jamb depth and the constant 4.5625 go to
                ' Perform_BM_Cutlenght_Adjustment_With_Sill_Slope. Any non-zero result is added to
                ' the height add-on.
                Dim Adjustment_bmEnd As Single = Perform_BM_Cutlenght_Adjustment_With_Sill_Slope(JambDepth, 4.5625F)
                If (Not Adjustment_bmEnd = 0.0) Then
                    SelectedBM.HeightAddon = SelectedBM.HeightAddon + Adjustment_bmEnd
                End If

            End If

            ' This STANDARD branch repeats the low profile branch step for step. The two sill
            ' types are exclusive, so at most one height change is applied.
            If CSSharedFunctions.GetAnswerBackendNameBaseProduct(ow, qgFRAME, qFRAME__SILL_TYPE) = "STANDARD" Then
                'adjust bm end based on measured jamb depth
                Dim JambDepth As Single = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__JAMB_WIDTH)
                If (JambDepth < 0) Then JambDepth = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)

                Dim Adjustment_bmEnd As Single = Perform_BM_Cutlenght_Adjustment_With_Sill_Slope(JambDepth, 4.5625F)
                If (Not Adjustment_bmEnd = 0.0) Then
                    SelectedBM.HeightAddon = SelectedBM.HeightAddon + Adjustment_bmEnd
                End If

            End If
            Return SelectedBM
        Catch ex As Exception
            ' On an exception the same entry is returned, carrying whatever add-on changes were
            ' made before the failure.
            Return SelectedBM
        End Try

    End Function

    ''' <summary>
    ''' Returns the jamb width answer when it is zero or more. Otherwise it returns the base jamb
    ''' depth plus the exterior extension depth, but only for the two extension answers handled
    ''' below. For any other extension answer it returns 0.
    ''' </summary>
    Private Function GetJambDepthForBM(ByVal ow As Window, ByVal isoutswing As Boolean) As Single
        Dim JambDepth As Single = 0.0
        Dim Rval As Single = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__JAMB_WIDTH)
        If Rval < 0 Then
            Rval = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__BASE_JAMB_DEPTH)
            Dim CustomJambExtension As String = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH)
            ' Both sides are upper-cased, so these answers match regardless of case.
            Select Case CustomJambExtension.ToUpper
                Case "Extend all to the exterior".ToUpper
                    ' For example, a jamb width of -1, a base depth of 4.5625, the answer Custom
                    ' and an extension depth of 1 give 5.5625. Both cases add the extension depth
                    ' the same way.
                    JambDepth = Rval + CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH)
                Case "Custom".ToUpper
                    JambDepth = Rval + CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH)
            End Select
        Else
            JambDepth = Rval
        End If
        Return JambDepth

    End Function


    ''' <summary>
    ''' True only when the sill extended answer matches case-insensitively, all three depths are
    ''' positive, and the jamb depth is at least the base sill depth. For example, a jamb of 5.5625
    ''' against a base sill of 4.5625 gives True. SillDepth is only tested for being positive.
    ''' </summary>
    Private Function IsBMOnHornSittingOnExtension(ByVal ow As Window, ByVal isoutswing As Boolean) As Boolean
        Dim BMOnHornSittingOnPlywoodSill As Boolean = False
        Dim BaseSillDepth As Single = 0
        Dim JambDepth As Single = 0
        Dim SillDepth As Single = 0
        JambDepth = GetJambDepthForBM(ow, isoutswing)
        BaseSillDepth = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__BASE_SILL_DEPTH)
        SillDepth = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__SILL_DEPTH)

        Dim SillExtendedToSitBrickmould As String = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__SILL_EXTENDED_TO_SIT_BRICKMOULD)
        Select Case SillExtendedToSitBrickmould.ToUpper

            Case "Sill extended to sit brickmould".ToUpper
                If BaseSillDepth > 0 And SillDepth > 0 And JambDepth > 0 Then
                    If JambDepth >= BaseSillDepth Then
                        BMOnHornSittingOnPlywoodSill = True
                    End If
                End If

        End Select
        Return BMOnHornSittingOnPlywoodSill
    End Function

    ''' <summary>
    ''' Gives the sill height at the jamb end. It starts from a height at the horn for each sill
    ''' type and, when the sill angle is non-zero, subtracts the slope drop over the jamb depth. An
    ''' unrecognised sill type leaves the horn height at -1 with no angle, so -1 is returned.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_Calculate_SillHeight_At_JambEnd(ByVal ow As Window, ByVal IsOutswing As Boolean) As Single
        Dim SillHeight As Single = 0.0
        Dim JambDepth As Single = GetJambDepthForBM(ow, IsOutswing)
        Dim BaseJambDepth = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__BASE_JAMB_DEPTH)
        Dim SillType As String = CSSharedFunctions.GetAnswerBackendNameBaseProduct(ow, qgFRAME, qFRAME__SILL_TYPE)
        Dim SillHeightAtHorn As Single = -1.0
        Dim SillAngle As Single = 0.0
        Dim SillAdjustment As Single = 0.0
        Dim SillHeightDrop As Single = 0.0
        Dim BMOnHornSittingOnPlywoodSill As Boolean = IsBMOnHornSittingOnExtension(ow, IsOutswing)
        Select Case SillType.ToUpper
            Case "Standard".ToUpper
                SillHeightAtHorn = 1.625
                SillAngle = 6.0
                ' An inswing standard sill slopes at 6 degrees from 1.625 and receives the GetSHAO
                ' adjustment. An outswing standard sill is treated as flat at 0.875 with no
                ' adjustment.
                If (Not IsOutswing) Then
                    ' When the brickmould sits on an extension, the sill is treated as flat at
                    ' 0.875. It is lowered by the 6 degree slope over only the part of the jamb
                    ' beyond the base jamb depth.
                    If (BMOnHornSittingOnPlywoodSill) Then
                        SillAngle = 0
                        SillHeightAtHorn = (0.5 + 0.375)
                        If (JambDepth > BaseJambDepth) Then
                            Dim Down_Length As Single = JambDepth - BaseJambDepth
                            ' The drop is tan(6 degrees) times the extra length, passed through
                            ' RoundToFraction with a 0.0625 step. For 1 inch of extra jamb the raw
                            ' drop is about 0.105.
                            SillHeightDrop = CSSharedFunctions.RoundToFraction(System.Math.Tan(6 * (Math.PI / 180)) * Down_Length, 0.0625, 1)
                            SillHeightAtHorn = SillHeightAtHorn - SillHeightDrop
                        End If

                    End If
                    SillAdjustment = CSSharedFunctions.GetSHAO()
                Else
                    SillAngle = 0
                    SillHeightAtHorn = (0.5 + 0.375)
                End If
            Case "Low Profile Sill".ToUpper
                SillHeightAtHorn = (0.5 + 0.375)
                SillAngle = 6.0
                SillAdjustment = CSSharedFunctions.GetSHAO()
            ' The handicapped and plywood sills are flat at 0.5, and the outswing butt sill is
            ' flat at 1.0625. None of these three receives the GetSHAO adjustment.
            Case "Handicapped".ToUpper
                SillHeightAtHorn = 0.5
                SillAngle = 0
            Case "Plywood Sill".ToUpper
                SillHeightAtHorn = 0.5
                SillAngle = 0
            Case "Outswing Butt Sill".ToUpper
                SillHeightAtHorn = (0.75 + 0.3125)
                SillAngle = 0
        End Select
        If SillAngle = 0 Then
            SillHeight = SillHeightAtHorn
        Else
            ' For example, a standard inswing sill with a 4.5625 jamb has a raw drop of about
            ' 0.105 times 4.5625, or 0.48. The value after RoundToFraction is taken from 1.625. A
            ' jamb depth of 0 from GetJambDepthForBM gives no drop.
            Dim SillDrop As Single = CSSharedFunctions.RoundToFraction(System.Math.Tan(SillAngle * (Math.PI / 180)) * JambDepth, 0.0625, 1)
            SillHeight = SillHeightAtHorn - SillDrop
        End If
        ' SillAdjustment is still 0 for every type that did not call GetSHAO, so this line only
        ' affects the sloped standard and low profile cases.
        SillHeight = SillHeight + SillAdjustment
        Return SillHeight

    End Function

    ''' <summary>
    ''' Replaces the caller's entry, passed ByRef, with a copy of the table 3 entry of the same
    ''' name, but only for inswing doors on a STANDARD sill. In every other case, and when no name
    ''' matches, the entry is left as it was.
    ''' </summary>
    Private Sub SetBrickmouldDimension_entranceDoor_OffSet_Bm_On_Horn(ByVal SillType As String, ByVal Isoutswing As Boolean, ByRef BmEnum As BrickMouldEnum)

        Dim CustomBMList As List(Of BrickMouldEnum) = Nothing

        If Not Isoutswing Then
            Select Case SillType.ToUpper
                Case "STANDARD"
                    CustomBMList = SetBrickmouldDimension_entranceDoor_buildBMList_3()
            End Select
        Else
            ' The outswing STANDARD case selects no table, so CustomBMList stays Nothing and no
            ' swap happens.
            Select Case SillType.ToUpper
                Case "STANDARD"

            End Select
        End If

        If Not CustomBMList Is Nothing Then
            For Each rEnum As BrickMouldEnum In CustomBMList
                ' Names are compared with =, so a name must match the table entry exactly to be
                ' swapped. The first match wins.
                If BmEnum.Name = rEnum.Name Then
                    ' A clone is assigned rather than the table's own entry, so the caller holds
                    ' its own copy of the values.
                    BmEnum = CType(rEnum.Clone, BrickMouldEnum)
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

End Class
