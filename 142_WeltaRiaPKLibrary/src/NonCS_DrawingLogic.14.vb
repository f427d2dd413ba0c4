' Turns the answer to a window's operation question into drawing parameters for the product being
' drawn. GetOperationParameters reads the answer's description text and logs whether one was
' found. It then branches on DrawingInfo.ProductType to build a processed operation string and
' per-panel keys such as "Left Operation" or "Up Operation" in DrawingInfo.Parameters. For several
' multi-panel products the dash-separated answer is read position by position, and
' DrawingInfo.CurrentUnitProcessing picks which panel's direction is wanted, so the caller must
' set ProductType and CurrentUnitProcessing first. The method ends by storing the processed string
' under "Operation" and the raw answer in DrawingInfo.Operation.
Imports WeltaRia.BasicDrawing.Enumerations
Imports WeltaRia.CommonLibrary.Enumerations
Imports WeltaRia.BasicDrawing.Arcs
Imports WeltaRia.BasicDrawing.Lines
Imports WeltaRia.BasicDrawing.Arrows
Imports WeltaRia.BasicDrawing.Tools
Imports WeltaRia.BasicDrawing.Polygons
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "INTERNALLY CALLED DRAWING ASSIGNMENT SUBROUTINES"

#Region "DRAWING INFORMATION LOADING SUBROUTINES"

    ''' <summary>
    ''' Getting the operation for drawing in.  This is a rather large function, but most of it is side case
    ''' Some cases use a different data source for the operation and the logic is lengthy, if not deeply complicated
    ''' </summary>
    ''' <remarks>Function moves around a lot of data and information</remarks>
    Public Overridable Sub GetOperationParameters(ByVal window As WeltaRia.AWindow, ByRef DrawingInfo As DrawingInformation)
        ' strOperation holds the raw answer text and strProcessedOperation holds the value later
        ' stored under "Operation". Both start empty, so a branch that matches nothing leaves
        ' "Operation" empty rather than carrying the raw text over.
        Dim strOperation As String = "", strProcessedOperation As String = ""
        Dim qnOperation As Question
        ' strValue only holds a parameter key name, and only the entry-door and four-panel slider
        ' branches use it.
        Dim strValue As String = String.Empty

#Region "GETTING THE OPERATION FOR PROCESSING"
        'Checking operation
        qnOperation = GetOperationQuestion(window)
        ' When GetOperationQuestion returns Nothing, strOperation stays empty. The product
        ' branches below then match none of their operation strings, and only the branches that
        ' set fixed values without reading the answer still produce parameters.
        If qnOperation IsNot Nothing Then strOperation = QnAHelpers.GetCurrentAnswersName(qnOperation, NameTypes.Description)
        ' An empty answer is logged at Alert level but does not stop the method, so the product
        ' branches still run and may still add fixed parameters.
        If Len(strOperation) > 0 Then
            StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetDrawingInformation -> GetParameters -> GetOperationParameters>  " & _
                                  "Loaded value from operation question.", "Found Operation:  " & strOperation)
        Else
            StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetDrawingInformation -> GetParameters -> GetOperationParameters>  " & _
                                  "No operation question found.", "", StatusErrorLevels.Alert)
        End If
#End Region

        ' This first Select only flags tilt-turn products and is separate from the main Select
        ' below. A product listed here, such as Sentinel_XO, Embassy_Series or
        ' Vinyl_3_Replacement, gets "TiltTurn" plus whatever its own branch adds later.
        Select Case DrawingInfo.ProductType
            Case ProductTypes.Embassy_Series, ProductTypes.Vinyl_3_Replacement, ProductTypes.Vinyl_3_Replacement_Tilt_Wash, _
                 ProductTypes.Vinyl_3_Block_Tilt_Wash, ProductTypes.Wood_3_92_Prophet, ProductTypes.Manual_Sash_Window, _
                 ProductTypes.Sentinel_XO
                ' Added before the answer is examined, so these products carry the flag even when
                ' the operation answer is empty or unrecognised.
                DrawingInfo.Parameters.Add("TiltTurn", "Yes")
        End Select

        ' Main dispatch on product type. Each branch rewrites the answer into
        ' strProcessedOperation, adds per-panel parameters, or does both. Several branches never
        ' set a processed value, so "Operation" is added empty for those products.
        Select Case DrawingInfo.ProductType
            Case ProductTypes.Alum_1_54, ProductTypes.Alum_SGD_2, ProductTypes.Alum_2_54
                ' Only "Left" and "Right" pass through unchanged. Any other answer leaves the
                ' processed operation empty for these aluminum products.
                Select Case strOperation
                    Case "Left", "Right"
                        Select Case strOperation
                            Case "Left" : strProcessedOperation = "Left"
                            Case "Right" : strProcessedOperation = "Right"
                        End Select
                End Select
            Case ProductTypes.Embassy_Series
                ' Embassy products turn a plain direction into its tilt form, so "Left" becomes
                ' "Left Tilt"; any other answer stays empty.
                Select Case strOperation
                    Case "Left" : strProcessedOperation = "Left Tilt"
                    Case "Right" : strProcessedOperation = "Right Tilt"
                End Select
            ' Only the single matching word is accepted here and in the Wood_2_92 branch below;
            ' any other answer leaves the processed value empty.
            Case ProductTypes.Wood_1_92, ProductTypes.Sentinel_Awning
                Select Case strOperation
                    Case "Awning" : strProcessedOperation = "Awning"
                End Select
            Case ProductTypes.Wood_2_92
                Select Case strOperation
                    Case "Hopper" : strProcessedOperation = "Hopper"
                End Select
            ' SmartReplace does not read the answer and is always drawn as "OO".
            Case ProductTypes.SmartReplace
                strProcessedOperation = "OO"
            ' These sliding products do not read the answer. Both panels are always set as Left
            ' and Right operating, and the processed value is always "XX".
            Case ProductTypes.Wood_SGD_101, ProductTypes.Wood_SGD_Sash, ProductTypes.Manual_Sash_Door
                DrawingInfo.Parameters.Add("Left Operation", "Left")
                DrawingInfo.Parameters.Add("Right Operation", "Right")
                strProcessedOperation = "XX"
            ' Single-hung vinyl does not read the answer and only gets an up arrow. The
            ' double-hung branch below adds both an up and a down arrow.
            Case ProductTypes.Vinyl_1_82_Replacement, ProductTypes.Vinyl_1_82_Block
                strProcessedOperation = "Single Hung"
                DrawingInfo.Parameters.Add("Up Operation", "Arrow")
            Case ProductTypes.Vinyl_2_82, ProductTypes.Vinyl_2_82_Replacement_SH
                strProcessedOperation = "Double Hung"
                DrawingInfo.Parameters.Add("Up Operation", "Arrow")
                DrawingInfo.Parameters.Add("Down Operation", "Arrow")
            ' Sliders keep "XO" or "OX" and put an arrow on the side named by the X. Any other
            ' answer adds no arrow and leaves the processed value empty. Sentinel_XO also received
            ' "TiltTurn" from the first Select.
            Case ProductTypes.Alum_1_101_Outswing, ProductTypes.Vinyl_1_82_Slider, ProductTypes.Wood_2OXO, _
                 ProductTypes.Wood_2XO, ProductTypes.Sentinel_XO
                Select Case strOperation
                    ' "XO" marks the left panel as the operable one.
                    Case "XO", "XO", "XO"
                        DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                        strProcessedOperation = "XO"
                    Case "OX", "OX", "OX"
                        DrawingInfo.Parameters.Add("Right Operation", "Arrow")
                        strProcessedOperation = "OX"
                End Select
            Case ProductTypes.Alum_2_82
                'XX has an operation but no up/down operation
                strProcessedOperation = "XX"
                ' Unlike the slider branch above, the answer is not read here, so both side arrows
                ' are added for every Alum_2_82 unit.
                DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                DrawingInfo.Parameters.Add("Right Operation", "Arrow")
            Case ProductTypes.Alum_3OXO, ProductTypes.Alum_3OXO_Slider_Block
                '
                ' NOTE: OXO, and XOX have the same operations as well
                '
                Select Case strOperation
                    ' Any of the five recognised three-panel codes is stored unchanged as the
                    ' processed operation. The inner Select then adds arrows only for the operable
                    ' positions.
                    Case "XOX", "OXO Left", "OXO Right", "XOO", "OOX", "XOX", "OXO Left", "OXO Right", "XOO", "OOX"
                        strProcessedOperation = strOperation
                        Select Case strOperation
                            ' "XOX" arrows both outer panels, "OXO Left" and "OXO Right" arrow
                            ' only the center panel in the named direction, and "XOO" or "OOX"
                            ' arrow the single operable outer panel.
                            Case "XOX", "XOX"
                                DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                                DrawingInfo.Parameters.Add("Right Operation", "Arrow")
                            Case "OXO Left", "OXO Left"
                                DrawingInfo.Parameters.Add("Center Operation", "Left Arrow")
                            Case "OXO Right", "OXO Right"
                                DrawingInfo.Parameters.Add("Center Operation", "Right Arrow")
                            Case "XOO", "XOO"
                                DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                            Case "OOX", "OOX"
                                DrawingInfo.Parameters.Add("Right Operation", "Arrow")
                        End Select
                End Select
            ' Four-panel codes. "XOOX" arrows the outer panels toward the center, so the left
            ' panel gets a right arrow and the right panel gets a left arrow. "OXXO" arrows the
            ' two center panels outward.
            Case ProductTypes.Wood_2OXXO, ProductTypes.Alum_2OXXO_Slider_Block
                Select Case strOperation
                    Case "XOOX", "OXXO", "XOOX", "OXXO"
                        Select Case strOperation
                            Case "XOOX", "XOOX"
                                strProcessedOperation = "XOOX"
                                DrawingInfo.Parameters.Add("Left Operation", "Right Arrow")
                                DrawingInfo.Parameters.Add("Right Operation", "Left Arrow")
                            Case "OXXO", "OXXO"
                                strProcessedOperation = "OXXO"
                                DrawingInfo.Parameters.Add("Center Left Operation", "Left Arrow")
                                DrawingInfo.Parameters.Add("Center Right Operation", "Right Arrow")
                        End Select
                End Select
            Case ProductTypes.Alum_3_76_Replacement_SH, ProductTypes.Alum_3_82_Window_Complete, _
                 ProductTypes.Alum_3_82_Replacement, ProductTypes.Vinyl_3_82_D, _
                 ProductTypes.Wood_3_92_1_4_3_4_Contemp, ProductTypes.Vinyl_3_Replacement_Equalized, _
                 ProductTypes.Vinyl_3_Block_Equal, ProductTypes.Vinyl_3_Replacement_Equalized_Husk, ProductTypes.Vinyl_3_Replacement_Nall_Fin
                ' Added before the unit check, so these products carry this flag even when the
                ' answer matches no list.
                DrawingInfo.Parameters.Add("Operation Within Daylight Opening", "No")
                ' CurrentUnitProcessing, from 1 to 3, picks which dash-separated position of the
                ' answer is read. Each list holds the codes whose chosen position is XL or XR,
                ' plus named forms such as "Left / Fixed". For "XL-XR-O", unit 1 yields "Left",
                ' unit 2 yields "Right", and unit 3 is fixed ("O"), matches nothing and stays
                ' empty. A unit number outside 1 to 3 also leaves the value empty.
                Select Case DrawingInfo.CurrentUnitProcessing
                    Case 1
                        Select Case strOperation
                            Case "Left", "Left / Fixed", "XL-XR", "XL-XL", "XL-O-O", "XL-XL-O", _
                                 "XL-O-XL", "XL-XL-XL", "XL-XR-O", "XL-O-XR", "XL-XL-XR", "XL-XR-XR", "XL-XR-XL"
                                strProcessedOperation = "Left"
                            Case "Right", "Right / Fixed", "XR-XL", "XR-XR", "XR-O-O", "XR-XR-O", _
                                 "XR-O-XR", "XR-XR-XR", "XR-XL-O", "XR-O-XL", "XR-XL-XL", "XR-XR-XL", "XR-XL-XR"
                                strProcessedOperation = "Right"
                        End Select
                    Case 2
                        ' Second position. For example "O-XR-O" gives "Right", and "XL-O-O"
                        ' matches neither list because its second panel is fixed.
                        Select Case strOperation
                            Case "Fixed / Left", "XL-XL", "XR-XL", "O-XL-O", "XL-XL-O", "O-XL-XL", _
                                 "XL-XL-XL", "XR-XL-O", "O-XL-XR", "XL-XL-XR", "XR-XL-XL", "XR-XL-XR"
                                strProcessedOperation = "Left"
                            Case "Fixed / Right", "XR-XR", "XL-XR", "O-XR-O", "XR-XR-O", "O-XR-XR", _
                                 "XR-XR-XR", "XL-XR-O", "O-XR-XL", "XL-XR-XR", "XR-XR-XL", "XL-XR-XL"
                                strProcessedOperation = "Right"
                        End Select
                    Case 3
                        ' Third position, used only for three-panel codes. Two-panel codes never
                        ' match here.
                        Select Case strOperation
                            Case "O-O-XL", "O-XL-XL", "XL-O-XL", "XL-XL-XL", "O-XR-XL", "XR-O-XL", _
                                 "XR-XL-XL", "XR-XR-XL", "XL-XR-XL"
                                strProcessedOperation = "Left"
                            Case "O-O-XR", "O-XR-XR", "XR-O-XR", "XR-XR-XR", "O-XL-XR", "XL-O-XR", _
                                  "XL-XL-XR", "XL-XR-XR", "XR-XL-XR"
                                strProcessedOperation = "Right"
                        End Select
                End Select
            ' Uses the same position lookup as the branch above, but the results are the tilt
            ' forms, and these lists also accept two-panel codes such as "XL-O". For example,
            ' "XR-O" gives "Right Tilt" on unit 1 and nothing on unit 2.
            Case ProductTypes.Vinyl_3_Replacement, ProductTypes.Vinyl_3_Replacement_Tilt_Wash, ProductTypes.Vinyl_3_Block_Tilt_Wash
                DrawingInfo.Parameters.Add("Operation Within Daylight Opening", "No")
                Select Case DrawingInfo.CurrentUnitProcessing
                    Case 1
                        Select Case strOperation
                            Case "Left", "XL-O", "XL-XR", "XL-XL", "XL-O-O", _
                                 "XL-XL-O", "XL-O-XL", "XL-XL-XL", "XL-XR-O", _
                                 "XL-O-XR", "XL-XL-XR", "XL-XR-XR", "XL-XR-XL"
                                strProcessedOperation = "Left Tilt"
                            Case "Right", "XR-O", "XR-XL", "XR-XR", "XR-O-O", _
                                 "XR-XR-O", "XR-O-XR", "XR-XR-XR", "XR-XL-O", _
                                 "XR-O-XL", "XR-XL-XL", "XR-XR-XL", "XR-XL-XR"
                                strProcessedOperation = "Right Tilt"
                        End Select
                    Case 2
                        Select Case strOperation
                            Case "O-XL", "XL-XL", "XR-XL", "O-XL-O", "XL-XL-O", "O-XL-XL", _
                                 "XL-XL-XL", "XR-XL-O", "O-XL-XR", "XL-XL-XR", "XR-XL-XL", "XR-XL-XR"
                                strProcessedOperation = "Left Tilt"
                            Case "O-XR", "XR-XR", "XL-XR", "O-XR-O", "XR-XR-O", "O-XR-XR", _
                                 "XR-XR-XR", "XL-XR-O", "O-XR-XL", "XL-XR-XR", "XR-XR-XL", "XL-XR-XL"
                                strProcessedOperation = "Right Tilt"
                        End Select
                    Case 3
                        Select Case strOperation
                            Case "O-O-XL", "O-XL-XL", "XL-O-XL", "XL-XL-XL", "O-XR-XL", "XR-O-XL", _
                                 "XR-XL-XL", "XR-XR-XL", "XL-XR-XL"
                                strProcessedOperation = "Left Tilt"
                            Case "O-O-XR", "O-XR-XR", "XR-O-XR", "XR-XR-XR", "O-XL-XR", "XL-O-XR", _
                                  "XL-XL-XR", "XL-XR-XR", "XR-XL-XR"
                                strProcessedOperation = "Right Tilt"
                        End Select
                End Select
            Case ProductTypes.Wood_3_92, ProductTypes.Alum_3OXO_Prime, ProductTypes.Vinyl_3_Street_Fin
                ' Flag added before the unit lookup, as in the three-panel branches.
                DrawingInfo.Parameters.Add("Operation Within Daylight Opening", "No")

                ' Four-panel version of the position lookup, covering units 1 to 4. For
                ' "XL-O-O-XR", unit 1 matches "Left", units 2 and 3 match nothing, and unit 4
                ' matches "Right".
                Dim processingUnit As Integer = DrawingInfo.CurrentUnitProcessing
                Select Case processingUnit
                    Case 1
                        Select Case strOperation
                            Case "XL-O-O-O", "XL-XL-O-O", "XL-O-O-XL", "XL-XL-XL-O", _
                            "XL-XL-O-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "XL-XR-O-O", _
                            "XL-O-O-XR", "XL-XL-XR-O", "XL-XR-XR-O", "XL-XR-XL-O", _
                            "XL-O-XL-XR", "XL-O-XR-XR", "XL-O-XR-XL", "XL-XL-O-XR", _
                            "XL-XR-O-XR", "XL-XR-O-XL", "XL-XL-XL-XR", "XL-XL-XR-XR", _
                            "XL-XR-XR-XR", "XL-XR-XR-XL", "XL-XL-XR-XL", "XL-XR-XL-XL"
                                strProcessedOperation = "Left"
                            Case "XR-O-O-O", "XR-XR-O-O", "XR-O-O-XR", "XR-XR-XR-O", _
                            "XR-XR-O-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "XR-XL-O-O", _
                            "XR-O-O-XL", "XR-XR-XL-O", "XR-XL-XL-O", "XR-XL-XR-O", _
                            "XR-O-XR-XL", "XR-O-XL-XL", "XR-O-XL-XR", "XR-XR-O-XL", _
                            "XR-XL-O-XL", "XR-XL-O-XR", "XR-XR-XR-XL", "XR-XR-XL-XL", _
                            "XR-XL-XL-XL", "XR-XL-XL-XR"
                                strProcessedOperation = "Right"
                        End Select
                    ' Second position of the four-part code. An "O" there leaves the processed
                    ' value empty.
                    Case 2
                        Select Case strOperation
                            Case "O-XL-O-O", "XL-XL-O-O", "O-XL-XL-O", "XL-XL-XL-O", _
                            "O-XL-XL-XL", "XL-XL-O-XL", "XL-XL-XL-XL", "XR-XL-O-O", _
                            "O-XL-XR-O", "XL-XL-XR-O", "XR-XL-XL-O", "XR-XL-XR-O", _
                            "O-XL-XL-XR", "O-XL-XR-XR", "O-XL-XR-XL", "XL-XL-O-XR", _
                            "XR-XL-O-XL", "XR-XL-O-XR", "XL-XL-XL-XR", "XL-XL-XR-XR", _
                            "XR-XL-XL-XL", "XR-XL-XL-XR", "XL-XL-XR-XL"
                                strProcessedOperation = "Left"
                            Case "O-XR-O-O", "XR-XR-O-O", "O-XR-XR-O", "XR-XR-XR-O", _
                            "O-XR-XR-XR", "XR-XR-O-XR", "XR-XR-XR-XR", "XL-XR-O-O", _
                            "O-XR-XL-O", "XL-XR-XR-O", "XR-XR-XL-O", "XL-XR-XL-O", _
                            "O-XR-XR-XL", "O-XR-XL-XL", "O-XR-XL-XR", "XL-XR-O-XR", _
                            "XR-XR-O-XL", "XL-XR-O-XL", "XL-XR-XR-XR", "XR-XR-XR-XL", _
                            "XR-XR-XL-XL", "XL-XR-XR-XL", "XL-XR-XL-XL"
                                strProcessedOperation = "Right"
                        End Select
                    ' Third position. For example "O-O-XL-O" gives "Left" only on this unit.
                    Case 3
                        Select Case strOperation
                            Case "O-O-XL-O", "O-XL-XL-O", "O-O-XL-XL", "XL-XL-XL-O", _
                            "O-XL-XL-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "O-XR-XL-O", _
                            "O-O-XL-XR", "XR-XR-XL-O", "XR-XL-XL-O", "XL-XR-XL-O", _
                            "O-XL-XL-XR", "O-XR-XL-XL", "O-XR-XL-XR", "XL-O-XL-XR", _
                            "XR-O-XL-XL", "XR-O-XL-XR", "XL-XL-XL-XR", "XR-XR-XL-XL", _
                            "XR-XL-XL-XL", "XR-XL-XL-XR", "XL-XR-XL-XL"
                                strProcessedOperation = "Left"
                            Case "O-O-XR-O", "O-XR-XR-O", "O-O-XR-XR", "XR-XR-XR-O", _
                            "O-XR-XR-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "O-XL-XR-O", _
                            "O-O-XR-XL", "XL-XL-XR-O", "XL-XR-XR-O", "XR-XL-XR-O", _
                            "O-XL-XR-XR", "O-XR-XR-XL", "O-XL-XR-XL", "XL-O-XR-XR", _
                            "XR-O-XR-XL", "XL-O-XR-XL", "XL-XL-XR-XR", "XL-XR-XR-XR", _
                            "XR-XR-XR-XL", "XL-XR-XR-XL", "XL-XL-XR-XL"
                                strProcessedOperation = "Right"
                        End Select
                    ' Fourth position. A unit number above 4 matches no case and leaves the value
                    ' empty.
                    Case 4
                        Select Case strOperation
                            Case "O-O-O-XL", "O-O-XL-XL", "XL-O-O-XL", "O-XL-XL-XL", _
                            "XL-XL-O-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "O-O-XR-XL", _
                            "XR-O-O-XL", "O-XR-XR-XL", "O-XR-XL-XL", "O-XL-XR-XL", _
                            "XR-O-XR-XL", "XR-O-XL-XL", "XL-O-XR-XL", "XR-XR-O-XL", _
                            "XR-XL-O-XL", "XL-XR-O-XL", "XR-XR-XR-XL", "XR-XR-XL-XL", _
                            "XR-XL-XL-XL", "XL-XR-XR-XL", "XL-XL-XR-XL", "XL-XR-XL-XL"
                                strProcessedOperation = "Left"
                            Case "O-O-O-XR", "O-O-XR-XR", "XR-O-O-XR", "O-XR-XR-XR", _
                            "XR-XR-O-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "O-O-XL-XR", _
                            "XL-O-O-XR", "O-XL-XL-XR", "O-XL-XR-XR", "O-XR-XL-XR", _
                            "XL-O-XL-XR", "XL-O-XR-XR", "XR-O-XL-XR", "XL-XL-O-XR", _
                            "XL-XR-O-XR", "XR-XL-O-XR", "XL-XL-XL-XR", "XL-XL-XR-XR", _
                            "XL-XR-XR-XR", "XR-XL-XL-XR"
                                strProcessedOperation = "Right"
                        End Select
                End Select
            Case ProductTypes.Wood_3_92_Prophet
                ' Unlike the other four-panel branches, this one does not use
                ' CurrentUnitProcessing. The four Selects below each read one position and add
                ' their own key, and strProcessedOperation is never set, so "Operation" ends up
                ' empty. For "XL-O-O-XR", only "Left Operation" = "Left Tilt" and "Right
                ' Operation" = "Right Tilt" are added.
                DrawingInfo.Parameters.Add("Operation Within Daylight Opening", "No")

                Select Case strOperation
                    Case "XL-O-O-O", "XL-XL-O-O", "XL-O-O-XL", "XL-XL-XL-O", _
                    "XL-XL-O-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "XL-XR-O-O", _
                    "XL-O-O-XR", "XL-XL-XR-O", "XL-XR-XR-O", "XL-XR-XL-O", _
                    "XL-O-XL-XR", "XL-O-XR-XR", "XL-O-XR-XL", "XL-XL-O-XR", _
                    "XL-XR-O-XR", "XL-XR-O-XL", "XL-XL-XL-XR", "XL-XL-XR-XR", _
                    "XL-XR-XR-XR", "XL-XR-XR-XL", "XL-XL-XR-XL", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add("Left Operation", "Left Tilt")
                    Case "XR-O-O-O", "XR-XR-O-O", "XR-O-O-XR", "XR-XR-XR-O", _
                    "XR-XR-O-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "XR-XL-O-O", _
                    "XR-O-O-XL", "XR-XR-XL-O", "XR-XL-XL-O", "XR-XL-XR-O", _
                    "XR-O-XR-XL", "XR-O-XL-XL", "XR-O-XL-XR", "XR-XR-O-XL", _
                    "XR-XL-O-XL", "XR-XL-O-XR", "XR-XR-XR-XL", "XR-XR-XL-XL", _
                    "XR-XL-XL-XL", "XR-XL-XL-XR"
                        DrawingInfo.Parameters.Add("Left Operation", "Right Tilt")
                End Select
                ' Second position sets "Center Left Operation". A fixed "O" there adds no key, so
                ' that panel has no entry at all.
                Select Case strOperation
                    Case "O-XL-O-O", "XL-XL-O-O", "O-XL-XL-O", "XL-XL-XL-O", _
                    "O-XL-XL-XL", "XL-XL-O-XL", "XL-XL-XL-XL", "XR-XL-O-O", _
                    "O-XL-XR-O", "XL-XL-XR-O", "XR-XL-XL-O", "XR-XL-XR-O", _
                    "O-XL-XL-XR", "O-XL-XR-XR", "O-XL-XR-XL", "XL-XL-O-XR", _
                    "XR-XL-O-XL", "XR-XL-O-XR", "XL-XL-XL-XR", "XL-XL-XR-XR", _
                    "XR-XL-XL-XL", "XR-XL-XL-XR", "XL-XL-XR-XL"
                        DrawingInfo.Parameters.Add("Center Left Operation", "Left Tilt")
                    Case "O-XR-O-O", "XR-XR-O-O", "O-XR-XR-O", "XR-XR-XR-O", _
                    "O-XR-XR-XR", "XR-XR-O-XR", "XR-XR-XR-XR", "XL-XR-O-O", _
                    "O-XR-XL-O", "XL-XR-XR-O", "XR-XR-XL-O", "XL-XR-XL-O", _
                    "O-XR-XR-XL", "O-XR-XL-XL", "O-XR-XL-XR", "XL-XR-O-XR", _
                    "XR-XR-O-XL", "XL-XR-O-XL", "XL-XR-XR-XR", "XR-XR-XR-XL", _
                    "XR-XR-XL-XL", "XL-XR-XR-XL", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add("Center Left Operation", "Right Tilt")
                End Select
                ' Third position sets "Center Right Operation", using the same lists as the
                ' Wood_3_92 unit-3 lookup but with tilt values.
                Select Case strOperation
                    Case "O-O-XL-O", "O-XL-XL-O", "O-O-XL-XL", "XL-XL-XL-O", _
                    "O-XL-XL-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "O-XR-XL-O", _
                    "O-O-XL-XR", "XR-XR-XL-O", "XR-XL-XL-O", "XL-XR-XL-O", _
                    "O-XL-XL-XR", "O-XR-XL-XL", "O-XR-XL-XR", "XL-O-XL-XR", _
                    "XR-O-XL-XL", "XR-O-XL-XR", "XL-XL-XL-XR", "XR-XR-XL-XL", _
                    "XR-XL-XL-XL", "XR-XL-XL-XR", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add("Center Right Operation", "Left Tilt")
                    Case "O-O-XR-O", "O-XR-XR-O", "O-O-XR-XR", "XR-XR-XR-O", _
                    "O-XR-XR-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "O-XL-XR-O", _
                    "O-O-XR-XL", "XL-XL-XR-O", "XL-XR-XR-O", "XR-XL-XR-O", _
                    "O-XL-XR-XR", "O-XR-XR-XL", "O-XL-XR-XL", "XL-O-XR-XR", _
                    "XR-O-XR-XL", "XL-O-XR-XL", "XL-XL-XR-XR", "XL-XR-XR-XR", _
                    "XR-XR-XR-XL", "XL-XR-XR-XL", "XL-XL-XR-XL"
                        DrawingInfo.Parameters.Add("Center Right Operation", "Right Tilt")
                End Select
                ' Fourth position sets "Right Operation". These four Selects add distinct keys, so
                ' one answer can add up to four entries.
                Select Case strOperation
                    Case "O-O-O-XL", "O-O-XL-XL", "XL-O-O-XL", "O-XL-XL-XL", _
                    "XL-XL-O-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "O-O-XR-XL", _
                    "XR-O-O-XL", "O-XR-XR-XL", "O-XR-XL-XL", "O-XL-XR-XL", _
                    "XR-O-XR-XL", "XR-O-XL-XL", "XL-O-XR-XL", "XR-XR-O-XL", _
                    "XR-XL-O-XL", "XL-XR-O-XL", "XR-XR-XR-XL", "XR-XR-XL-XL", _
                    "XR-XL-XL-XL", "XL-XR-XR-XL", "XL-XL-XR-XL", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add("Right Operation", "Left Tilt")
                    Case "O-O-O-XR", "O-O-XR-XR", "XR-O-O-XR", "O-XR-XR-XR", _
                    "XR-XR-O-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "O-O-XL-XR", _
                    "XL-O-O-XR", "O-XL-XL-XR", "O-XL-XR-XR", "O-XR-XL-XR", _
                    "XL-O-XL-XR", "XL-O-XR-XR", "XR-O-XL-XR", "XL-XL-O-XR", _
                    "XL-XR-O-XR", "XR-XL-O-XR", "XL-XL-XL-XR", "XL-XL-XR-XR", _
                    "XL-XR-XR-XR", "XR-XL-XL-XR"
                        DrawingInfo.Parameters.Add("Right Operation", "Right Tilt")
                End Select
            Case ProductTypes.Entry_Door_1, ProductTypes.Entry_Door_1_PG, ProductTypes.Entry_Door_1_Wood
                ' Single entry doors pass the answer through unchanged and add no panel keys.
                strProcessedOperation = strOperation
            Case ProductTypes.Entry_Door_2, ProductTypes.Entry_Door_2_French, ProductTypes.Entry_Door_2_PG, ProductTypes.Entry_Door_2_Wood
                strProcessedOperation = strOperation
                ' IIf with a False condition always returns its second argument, so the key here
                ' is "Left Operation". The same applies to every strValue assignment below.
                strValue = IIf(False, "Operation 1", "Left Operation").ToString
                Select Case strOperation
                    ' "Active / Passive" sets both panels: the left panel gets "Left" here and the
                    ' right panel gets "Right" in the next Select.
                    Case "XL-O", "Active / Passive", "XL-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "XR-O", "XR-XR", "XR-XL"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
                strValue = IIf(False, "Operation 2", "Right Operation").ToString
                Select Case strOperation
                    Case "O-XL", "XR-XL", "XL-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "O-XR", "Active / Passive", "XR-XR"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
            Case ProductTypes.Entry_Door_3, ProductTypes.Entry_Door_3_PG, ProductTypes.Entry_Door_3_Wood
                ' Three-panel doors use the same pattern with Left, Center and Right keys. Each
                ' list names the answers whose panel at that position opens that way. For "Passive
                ' / Active / Fixed", the left panel gets "Left", the center gets "Right", and the
                ' fixed right panel gets no key.
                strProcessedOperation = strOperation
                strValue = IIf(False, "Operation 1", "Left Operation").ToString
                Select Case strOperation
                    Case "Left / Fixed / Fixed", "Left Vent SL / Left / Fixed", "XL-O-XL", "XL-XL-XL", _
                         "Passive / Active / Fixed", "XL-O-XR", "Left Vent SL / Left / Right Vent SL", _
                         "Left Vent SL / Right / Right Vent SL", "XL-XR-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "Right / Fixed / Fixed", "XR-XR-O", "XR-O-XR", "XR-XR-XR", "XR-XL-O", _
                         "XR-O-XL", "XR-XL-XL", "XR-XR-XL", "XR-XL-XR"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
                ' Center panel key. Named forms such as "Fixed / Right / Fixed" and dash codes
                ' such as "O-XR-XL" are both accepted.
                strValue = IIf(False, "Operation 2", "Center Operation").ToString
                Select Case strOperation
                    Case "Fixed / Left / Fixed", "Left Vent SL / Left / Fixed", "O-XL-XL", "XL-XL-XL", _
                         "XR-XL-O", "Fixed / Passive / Active", "Left Vent SL / Left / Right Vent SL", _
                         "XR-XL-XL", "XR-XL-XR"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "Fixed / Right / Fixed", "XR-XR-O", "Fixed / Right / Right Vent SL", "XR-XR-XR", _
                         "Passive / Active / Fixed", "O-XR-XL", "Left Vent SL / Right / Right Vent SL", _
                         "XR-XR-XL", "XL-XR-XL"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
                ' Right panel key. An answer whose third panel is fixed, such as "XR-XL-O", adds
                ' no entry.
                strValue = IIf(False, "Operation 3", "Right Operation").ToString
                Select Case strOperation
                    Case "Fixed / Fixed / Left", "O-XL-XL", "XL-O-XL", "XL-XL-XL", "O-XR-XL", _
                         "XR-O-XL", "XR-XL-XL", "XR-XR-XL", "XL-XR-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "Fixed / Fixed / Right", "Fixed / Right / Right Vent SL", "XR-O-XR", "XR-XR-XR", _
                         "Fixed / Passive / Active", "XL-O-XR", "Left Vent SL / Left / Right Vent SL", _
                         "Left Vent SL / Right / Right Vent SL", "XR-XL-XR"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
            Case ProductTypes.Alum_3_Slider, ProductTypes.Alum_3_SL_PG, ProductTypes.Entry_Door_4_Wood
                ' Four-panel version with Left, Center Left, Center Right and Right keys. No
                ' processed value is set here, so "Operation" is added empty. For "Left Vent SL /
                ' Passive / Active / Right Vent SL", the four keys come out Left, Left, Right and
                ' Right.
                DrawingInfo.Parameters.Add("Operation Within Daylight Opening", "No")

                strValue = IIf(False, "Operation 1", "Left Operation").ToString
                Select Case strOperation
                    Case "Left / Fixed / Fixed / Fixed", "XL-XL-O-O", "XL-O-O-XL", "XL-XL-XL-O", _
                         "XL-XL-O-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "Passive / Active / Fixed / Fixed", _
                         "XL-O-O-XR", "XL-XL-XR-O", "XL-XR-XR-O", "XL-XR-XL-O", _
                         "Left Vent SL / Fixed / Left / Right Vent SL", "Left Vent SL / Fixed / Right / Right Vent SL", _
                         "XL-O-XR-XL", "Left Vent SL / Left / Fixed / Right Vent SL", "Left Vent SL / Right / Fixed / Right Vent SL", _
                         "XL-XR-O-XL", "XL-XL-XL-XR", "Left Vent SL / Passive / Active / Right Vent SL", _
                         "XL-XR-XR-XR", "XL-XR-XR-XL", "XL-XL-XR-XL", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "Right / Fixed / Fixed / Fixed", "XR-XR-O-O", "XR-O-O-XR", "XR-XR-XR-O", _
                         "XR-XR-O-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "XR-XL-O-O", _
                         "XR-O-O-XL", "XR-XR-XL-O", "XR-XL-XL-O", "XR-XL-XR-O", _
                         "XR-O-XR-XL", "XR-O-XL-XL", "XR-O-XL-XR", "XR-XR-O-XL", _
                         "XR-XL-O-XL", "XR-XL-O-XR", "XR-XR-XR-XL", "XR-XR-XL-XL", _
                         "XR-XL-XL-XL", "XR-XL-XL-XR"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
                ' Second panel key. Named forms with "Fixed" in this position, and dash codes with
                ' "O" here, add nothing.
                strValue = IIf(False, "Operation 2", "Center Left Operation").ToString
                Select Case strOperation
                    Case "Fixed / Left / Fixed / Fixed", "XL-XL-O-O", "O-XL-XL-O", "XL-XL-XL-O", _
                         "O-XL-XL-XL", "XL-XL-O-XL", "XL-XL-XL-XL", "XR-XL-O-O", _
                         "Fixed / Passive / Active / Fixed", "XL-XL-XR-O", "XR-XL-XL-O", "XR-XL-XR-O", _
                         "O-XL-XL-XR", "O-XL-XR-XR", "O-XL-XR-XL", "Left Vent SL / Left / Fixed / Right Vent SL", _
                         "XR-XL-O-XL", "XR-XL-O-XR", "XL-XL-XL-XR", "Left Vent SL / Passive / Active / Right Vent SL", _
                         "XR-XL-XL-XL", "XR-XL-XL-XR", "XL-XL-XR-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "Fixed / Right / Fixed / Fixed", "XR-XR-O-O", "O-XR-XR-O", "XR-XR-XR-O", _
                         "O-XR-XR-XR", "XR-XR-O-XR", "XR-XR-XR-XR", "Passive / Active / Fixed / Fixed", _
                         "O-XR-XL-O", "XL-XR-XR-O", "XR-XR-XL-O", "XL-XR-XL-O", _
                         "O-XR-XR-XL", "O-XR-XL-XL", "O-XR-XL-XR", "Left Vent SL / Right / Fixed / Right Vent SL", _
                         "XR-XR-O-XL", "XL-XR-O-XL", "XL-XR-XR-XR", "XR-XR-XR-XL", _
                         "XR-XR-XL-XL", "XL-XR-XR-XL", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
                ' Third panel key, read the same way as the second.
                strValue = IIf(False, "Operation 3", "Center Right Operation").ToString
                Select Case strOperation
                    Case "Fixed / Fixed / Left / Fixed", "O-XL-XL-O", "O-O-XL-XL", "XL-XL-XL-O", _
                         "O-XL-XL-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "O-XR-XL-O", _
                         "Fixed / Fixed / Passive / Active", "XR-XR-XL-O", "XR-XL-XL-O", "XL-XR-XL-O", _
                         "O-XL-XL-XR", "O-XR-XL-XL", "O-XR-XL-XR", "Left Vent SL / Fixed / Left / Right Vent SL", _
                         "XR-O-XL-XL", "XR-O-XL-XR", "XL-XL-XL-XR", "XR-XR-XL-XL", _
                         "XR-XL-XL-XL", "XR-XL-XL-XR", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "Fixed / Fixed / Right / Fixed", "O-XR-XR-O", "O-O-XR-XR", "XR-XR-XR-O", _
                         "O-XR-XR-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "Fixed / Passive / Active / Fixed", _
                         "O-O-XR-XL", "XL-XL-XR-O", "XL-XR-XR-O", "XR-XL-XR-O", _
                         "O-XL-XR-XR", "O-XR-XR-XL", "O-XL-XR-XL", "Left Vent SL / Fixed / Right / Right Vent SL", _
                         "XR-O-XR-XL", "XL-O-XR-XL", "Left Vent SL / Passive / Active / Right Vent SL", _
                         "XL-XR-XR-XR", "XR-XR-XR-XL", "XL-XR-XR-XL", "XL-XL-XR-XL"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
                ' Fourth panel key. "Fixed / Fixed / Fixed / Right" is the only named form that
                ' sets only this key.
                strValue = IIf(False, "Operation 4", "Right Operation").ToString
                Select Case strOperation
                    Case "Fixed / Fixed / Fixed / Left", "O-O-XL-XL", "XL-O-O-XL", "O-XL-XL-XL", _
                         "XL-XL-O-XL", "XL-O-XL-XL", "XL-XL-XL-XL", "O-O-XR-XL", _
                         "XR-O-O-XL", "O-XR-XR-XL", "O-XR-XL-XL", "O-XL-XR-XL", _
                         "XR-O-XR-XL", "XR-O-XL-XL", "XL-O-XR-XL", "XR-XR-O-XL", _
                         "XR-XL-O-XL", "XL-XR-O-XL", "XR-XR-XR-XL", "XR-XR-XL-XL", _
                         "XR-XL-XL-XL", "XL-XR-XR-XL", "XL-XL-XR-XL", "XL-XR-XL-XL"
                        DrawingInfo.Parameters.Add(strValue, "Left")
                    Case "Fixed / Fixed / Fixed / Right", "O-O-XR-XR", "XR-O-O-XR", "O-XR-XR-XR", _
                         "XR-XR-O-XR", "XR-O-XR-XR", "XR-XR-XR-XR", "Fixed / Fixed / Passive / Active", _
                         "XL-O-O-XR", "O-XL-XL-XR", "O-XL-XR-XR", "O-XR-XL-XR", _
                         "Left Vent SL / Fixed / Left / Right Vent SL", "Left Vent SL / Fixed / Right / Right Vent SL", _
                         "XR-O-XL-XR", "Left Vent SL / Left / Fixed / Right Vent SL", "Left Vent SL / Right / Fixed / Right Vent SL", _
                         "XR-XL-O-XR", "XL-XL-XL-XR", "Left Vent SL / Passive / Active / Right Vent SL", _
                         "XL-XR-XR-XR", "XR-XL-XL-XR"
                        DrawingInfo.Parameters.Add(strValue, "Right")
                End Select
            Case ProductTypes.Alum_SH
                ' Answers here use underscores for forms with one operable sash ("XL_O", "O_XR")
                ' and hyphens for forms with two. Any unlisted answer, including an empty one,
                ' falls to "XX", so this branch never leaves the processed value empty.
                Select Case strOperation
                    Case "XR_O", "XL_O"
                        strProcessedOperation = "XO"
                    Case "XR-XL", "XR-XR", "XL-XR", "XL-XL"
                        strProcessedOperation = "XX"
                    Case "O_XL", "O_XR"
                        strProcessedOperation = "OX"
                    Case Else
                        ' An empty or unrecognised answer is drawn as "XX", but neither sash key
                        ' is added below, because those Selects have no Else.
                        strProcessedOperation = "XX"
                End Select
                ' The first part of the code gives the left sash direction. For example, "XL_O"
                ' gives "Left Operation" = "Left" and no right key.
                Select Case strOperation
                    Case "XL_O", "XL-XL", "XL-XR"
                        DrawingInfo.Parameters.Add("Left Operation", "Left")
                    Case "XR_O", "XR-XR", "XR-XL"
                        DrawingInfo.Parameters.Add("Left Operation", "Right")
                End Select
                ' The second part gives the right sash direction. For example, "O_XR" gives "Right
                ' Operation" = "Right", and "OX" is the processed value.
                Select Case strOperation
                    Case "XL-XL", "XR-XL", "O_XL"
                        DrawingInfo.Parameters.Add("Right Operation", "Left")
                    Case "XL-XR", "XR-XR", "O_XR"
                        DrawingInfo.Parameters.Add("Right Operation", "Right")
                End Select
            Case ProductTypes.Vinyl_3_82_Tilt_With_Wash
                ' Each "O" in position 1, 2 or 3 adds the Up arrow, the Center "Both" marker or
                ' the Down arrow respectively. So "OXO" adds Up and Down, and "XOO" adds Center
                ' and Down. No processed value is set, so "Operation" stays empty.
                Select Case strOperation
                    Case "OOO"
                        DrawingInfo.Parameters.Add("Up Operation", "Arrow")
                        DrawingInfo.Parameters.Add("Center Operation", "Both")
                        DrawingInfo.Parameters.Add("Down Operation", "Arrow")
                    Case "XOO"
                        DrawingInfo.Parameters.Add("Center Operation", "Both")
                        DrawingInfo.Parameters.Add("Down Operation", "Arrow")
                    Case "XXO"
                        DrawingInfo.Parameters.Add("Down Operation", "Arrow")
                    ' All three sashes are "X", so no marker is added.
                    Case "XXX"
                    Case "OXX"
                        DrawingInfo.Parameters.Add("Up Operation", "Arrow")
                    Case "OOX"
                        DrawingInfo.Parameters.Add("Up Operation", "Arrow")
                        DrawingInfo.Parameters.Add("Center Operation", "Both")
                    Case "XOX"
                        DrawingInfo.Parameters.Add("Center Operation", "Both")
                    Case "OXO"
                        DrawingInfo.Parameters.Add("Up Operation", "Arrow")
                        DrawingInfo.Parameters.Add("Down Operation", "Arrow")
                End Select
            Case Else
                ' Products with no case above are logged at Alert level. Their processed operation
                ' comes from GetAttrStringValue, which receives the window's short description and
                ' the raw answer in its last two arguments.
                StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetOperationParameters>  No special case for specified product type of " & _
                                      """" & DrawingInfo.ProductType.ToString & """" & ", using default operation logic.", "", StatusErrorLevels.Alert)
                strProcessedOperation = GetAttrStringValue(window, 11, window.ShortDescription, "Operation", strOperation, strOperation)
        End Select


        ' Every path reaches this line, so "Operation" is added on each call even when empty. No
        ' branch above adds this key.
        DrawingInfo.Parameters.Add("Operation", strProcessedOperation)
        ' DrawingInfo.Operation keeps the unprocessed answer. Later code can therefore tell the
        ' raw text, such as "XL-XR-O", from the per-unit value stored above, such as "Right" for
        ' unit 2.
        DrawingInfo.Operation = strOperation
    End Sub

#End Region

#End Region

End Class
