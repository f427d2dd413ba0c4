' Replaces the standard drawing of entry-style doors with a parametric drawing and otherwise
' defers to the base drawing class. Each Before hook calls DrawingOverriden, which both decides
' and draws. For matching door types it clears the window's primitives and loads the "EntryDoor"
' parametric. It fills that parametric with dimensions, door type, hinge orientation, glass, slab
' or pattern images, swing and frame defaults read from the window's question groups, then copies
' the drawn primes, layers and glass back onto the window. When it returns True the base Before
' call is skipped, while the After hooks always run the base. IsFiberglassSlab picks steel or
' fiberglass slab questions, and GenerateWindowParametricString supplies the glass count.
#Region "Imports"

Imports WeltaRia
Imports System.IO
#End Region

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing
#Region "CONSTANTS"
    ''' <summary>
    ''' Question keys. qSLABMATERIAL is read from the unit type group; the fiberglass style and
    ''' texture keys are read from the "Door Panel" or "Sidelite Panel" group, depending on the
    ''' branch taken in DrawingOverriden.
    ''' </summary>
    Const qSLABMATERIAL As String = "Slab Material"
    Const qDOORPANELFIBERGLASSSLAB As String = "Fiberglass Slab Style"
    Const qSIDELITEFIBERGLASSSLAB As String = "Fiberglass Sidelite Style"
    Const qSIDELITEFIBERGLASSSLABTEXTURE As String = "Fiberglass Sidelite Texture"
    Const qDOORPANELFIBERGLASSSLABTEXTURE As String = "Fiberglass Slab Texture"

#End Region

    ''' <summary>
    ''' BeforeWindowDrawMe
    ''' </summary>
    ''' <param name="window"></param>
    ''' <remarks>
    ''' Notification that Window DrawMe is about to begin
    ''' Executed once for regular windows, once for each unit of indexed sections
    ''' Once per Mulled Combination, in Arch Door slabs and F15 Window Mullion Drawing
    ''' </remarks>
    Public Overrides Sub BeforeWindowDrawMe(ByVal window As AWindow)
        'OVERRIDES OF STANDARD DRAWING
        If DrawingOverriden(window) = False Then
            ' DrawingOverriden paints the unit itself as a side effect, so when it returns True
            ' the base drawing is skipped and does not replace the parametric output.
            MyBase.BeforeWindowDrawMe(window)
        End If
    End Sub
    ''' <summary>
    ''' Sliding glass doors get their proportions from the dedicated calculation; every other
    ''' product type uses the base routine. DrawingInfo is ByRef, so the chosen routine can fill or
    ''' replace it for the caller.
    ''' </summary>
    Public Overrides Sub GetProportionParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        If DrawingInfo.ProductType = ProductTypes.SGD Then
            CalculateSlidingGlassDoorPropotionParameters(window, DrawingInfo)
        Else
            MyBase.GetProportionParameters(window, DrawingInfo)
        End If
    End Sub
    ''' <summary>
    ''' AfterWindowDrawMe
    ''' </summary>
    ''' <param name="window"></param>
    ''' <remarks>
    ''' Notification that Window DrawMe is complete
    ''' Executed once for regular windows, once for each unit of indexed sections
    ''' Once per Mulled Combination, in Arch Door slabs and F15 Window Mullion Drawing
    ''' </remarks>
    Public Overrides Sub AfterWindowDrawMe(ByVal window As AWindow)
        ' Unlike the Before hook, this always runs the base notification, whether or not
        ' DrawingOverriden drew the unit.
        MyBase.AfterWindowDrawMe(window)
    End Sub

    ''' <summary>
    ''' BeforeIndexedWindowDrawMe
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="DrawSection"></param>
    ''' <remarks>
    ''' Notification that Individual Section DrawMe is about to begin
    ''' Executed once for regular windows, once for each unit of indexed sections
    ''' Executed once for Circular windows sectioning
    ''' </remarks>
    Public Overrides Sub BeforeIndexedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer)
        'OVERRIDES OF STANDARD DRAWING
        If DrawingOverriden(SourceWindow) = False Then
            ' Same gate as BeforeWindowDrawMe: a custom-drawn unit skips the base section drawing.
            ' DrawingOverriden runs again here, so the parametric drawing is repeated on each
            ' call.
            MyBase.BeforeIndexedWindowDrawMe(SourceWindow, DrawSection)
        End If
    End Sub

    ''' <summary>
    ''' AfterIndexedWindowDrawMe
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="DrawSection"></param>
    ''' <remarks> 
    ''' Notification that Individual Section DrawMe is complete
    ''' Executed once for regular windows, once for each unit of indexed sections
    ''' Executed once for Circular windows sectioning
    ''' </remarks>
    Public Overrides Sub AfterIndexedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer)
        ' Runs unconditionally, like the other After hooks.
        MyBase.AfterIndexedWindowDrawMe(SourceWindow, DrawSection)
    End Sub

    ''' <summary>
    ''' BeforeSectionedWindowDrawMe
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="DrawSection"></param>
    ''' <remarks>
    ''' Notification that Individual Section DrawMe is about to begin
    ''' Executed several times for Sectioned RectangularDrawing and
    ''' ShapeDrawing, once for each of the shape's sections
    ''' Executed twice for Arch Door fixed
    ''' </remarks>
    Public Overrides Sub BeforeSectionedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection)
        ' The DrawingOverriden gate is applied per shape section, so a custom-drawn unit
        ' suppresses every section's base drawing.
        If DrawingOverriden(SourceWindow) = False Then
            MyBase.BeforeSectionedWindowDrawMe(SourceWindow, DrawSection)
        End If
    End Sub

    ''' <summary>
    ''' AfterSectionedWindowDrawMe
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="DrawSection"></param>
    ''' <remarks>
    ''' Notification that Individual Section DrawMe has completed
    ''' Executed several times for Sectioned RectangularDrawing and
    ''' ShapeDrawing, once for each of the shape's sections
    ''' Executed twice for Arch Door fixed
    ''' </remarks>
    Public Overrides Sub AfterSectionedWindowDrawMe(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection)
        ' Always forwarded to the base, even for custom-drawn units.
        MyBase.AfterSectionedWindowDrawMe(SourceWindow, DrawSection)
    End Sub

    ''' <summary>
    ''' Returns True only when the unit type group holds a visible Slab Material question whose
    ''' current answer's backend name, uppercased, equals FIBERGLASS. Each AndAlso guards the next
    ''' lookup, so a null window, a missing group, question or answer, or a hidden question all
    ''' yield False.
    ''' </summary>
    Function IsFiberglassSlab(ByVal ow As Window) As Boolean
        IsFiberglassSlab = False
        If Not ow Is Nothing AndAlso Not ow.QuestionGroups(qgUNITTYPE) Is Nothing AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL) _
        Is Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL).Visible AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL).CurrentAnswer Is Nothing _
        AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL).CurrentAnswer.BackendName.ToUpper = "FIBERGLASS" Then
            IsFiberglassSlab = True
        End If
    End Function

    ''' <summary>
    ''' Decides whether the unit is drawn by the "EntryDoor" parametric and, if so, draws it here.
    ''' The result is True whenever the product type matched and was not excluded, even if
    ''' Drawing_UnitCheck then blocks drawing, so the base drawing is skipped in that case too.
    ''' Templates and unmatched types return False.
    ''' </summary>
    Private Function DrawingOverriden(ByVal SourceWindow As Window) As Boolean
        DrawingOverriden = False

        ' Template products never take the custom path, so the result stays False.
        If SourceWindow.ProductType <> ProductTypes.Template Then
            'Initialize local variables
            Dim ProductTypeName As String = "", CustomDrawString As String = "", OperationType As String = ""
            Try
                ' Matching uses substrings of the base product type's name, so any type whose name
                ' contains EntryDoor, GardenDoor or DoubleSwingingDoor qualifies; the bifold is
                ' matched by exact product type. An exception inside the Try leaves the flag as it
                ' was and skips the custom path.
                If InStr(SourceWindow.BaseProductType.ToString, "EntryDoor") > 0 Or _
                   InStr(SourceWindow.BaseProductType.ToString, "GardenDoor") > 0 Or _
                   InStr(SourceWindow.BaseProductType.ToString, "DoubleSwingingDoor") > 0 Or _
                   SourceWindow.ProductType = ProductTypes.VerticalPocketBifold Then
                    ' CustomDrawString holds the specific ProductType name, not the base type.
                    ' Later substring tests on it pick the door type and can force the swing.
                    CustomDrawString = SourceWindow.ProductType.ToString
                    DrawingOverriden = True
                End If
            Catch ex As Exception
            End Try

            ' OperationType stays empty when the group or the "Operation / Venting" question is
            ' missing, so the sidelite exclusion below cannot apply.
            If Not SourceWindow.QuestionGroups(qgUNITTYPE) Is Nothing Then
                If Not SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") Is Nothing Then _
                OperationType = SourceWindow.QuestionGroups("Unit Type").Questions("Operation / Venting").CurrentAnswerBackendName
            End If

            'exclude Sidelite only doors from custom drawing
            If DrawingOverriden = True And SourceWindow.ProductType = ProductTypes.AwningDoor AndAlso OperationType = "Direct Set Sidelite" Then
                DrawingOverriden = False
            End If

            ' Drawing happens only when the unit passes Drawing_UnitCheck and the type matched.
            ' Primitives are cleared first so the parametric output is not added to an earlier
            ' drawing.
            If Drawing_UnitCheck(SourceWindow) And DrawingOverriden = True Then
                Dim EntryDoorImageName As String = "" 'set value to emptystring
                Dim b_IsCommodityGlass As Boolean = CommodityGlassCheck(SourceWindow)


                Dim pk_DrawPK As Parametric

                'PK Painting method
                SourceWindow.oPC.ClearPrimes()
                ' The same "EntryDoor" parametric serves every matched type, including garden
                ' doors and the vertical pocket bifold.
                ProductTypeName = "EntryDoor"
                pk_DrawPK = DataAccess.GetParametric(ProductTypeName)
                ' Drawing_AddDimensionParameters returns the parametric it was given or a
                ' replacement, so the result is reassigned before further parameters are added.
                pk_DrawPK = Drawing_AddDimensionParameters(SourceWindow, pk_DrawPK)
                pk_DrawPK.AddParameter("StartX", SourceWindow.StartX)
                pk_DrawPK.AddParameter("StartY", SourceWindow.StartY)
                ' Only Left and Right facings add a Facing parameter; any other facing leaves it
                ' unset.
                If SourceWindow.Facing = FacingTypes.Left Then
                    pk_DrawPK.AddParameter("Facing", "Left")
                ElseIf SourceWindow.Facing = FacingTypes.Right Then
                    pk_DrawPK.AddParameter("Facing", "Right")
                End If


                Dim doortype As String
                ' The tests run in order, so the first match wins. A name containing GardenDoor,
                ' or both Double and SideLite, yields Double. A name with none of the markers
                ' yields Single.
                If (InStr(CustomDrawString, "Double") > 0 _
                    Or InStr(CustomDrawString, "GardenDoor")) Then
                    doortype = "Double"
                ElseIf InStr(CustomDrawString, "Triple") > 0 Then
                    doortype = "Triple"
                ElseIf InStr(CustomDrawString, "Quad") > 0 Then
                    doortype = "Quad"
                ElseIf InStr(CustomDrawString, "SideLite") > 0 Then
                    doortype = "Sidelight"
                Else
                    doortype = "Single"
                End If

                'Set the door types in the parametric
                pk_DrawPK.AddParameter("Door Type", doortype)

                Dim ohl As String = ""
                ' Builds a compact hinge code from the operation answer. Order matters: VENTING is
                ' removed before VENT, and SEMI OPERATIONAL is replaced before the spaces are
                ' stripped. For example, "Direct Set Sidelite" becomes "X SIDELITE", then "X ",
                ' then "X". "Left Hinged Venting" reduces to "L".
                ohl = CSSharedFunctions.GetAnswerBackendName(SourceWindow, qgUNITTYPE, "Operation / Venting").ToUpper()
                ohl = ohl.Replace("TRANSOM", "X").Replace("HINGED", "").Replace("DIRECT SET", "X").Replace("VENTING", "").Replace("SIDELITE", "").Replace("Semi Operational".ToUpper, "L").Replace("VENT", "").Replace("UNANSWERED", "X").Replace("PASSIVE", "L").Replace("ACTIVE", "R").Replace("FIXED", "F").Replace("LEFT", "L").Replace("RIGHT", "R").Replace(" ", "").Replace("/", "")
                pk_DrawPK.AddParameter("HingeOrientation", ohl)


                'do glass image name
                Dim glassimage As String = ""
                ' A missing glass image falls back to notfound.jpg. The "1" variant turns each
                ' "\\" into the configurator images folder plus a backslash, so "\\notfound.jpg"
                ' becomes that folder path followed by "\notfound.jpg".
                glassimage = GetGlassImagePath(SourceWindow)
                If glassimage <> "" Then
                    pk_DrawPK.AddParameter("Glass Image Name", glassimage)
                    pk_DrawPK.AddParameter("Glass Image Name 1", Replace(glassimage, "\\", DataAccess.ConfiguratorImagesPath & "\"))
                Else
                    pk_DrawPK.AddParameter("Glass Image Name", "\\notfound.jpg")
                    pk_DrawPK.AddParameter("Glass Image Name 1", Replace("\\notfound.jpg", "\\", DataAccess.ConfiguratorImagesPath & "\"))
                End If

                ' The glass count comes from the panel questions chosen by product type in
                ' GenerateWindowParametricString.
                pk_DrawPK.AddParameter("Glass Count", GenerateWindowParametricString(SourceWindow))

                'dynamic pattern image  
                Dim panelpatternexists As Boolean = True
                Dim panelstyle As String = ""
                Dim executivepaneldesign As String = ""

                ' panelstyle and executivepaneldesign are the two keys later given to
                ' GetSlabImagePath. Steel slabs use the style and executive design questions;
                ' fiberglass slabs use the style and texture questions.
                If Not (IsFiberglassSlab(SourceWindow)) Then


                    'get panel style
                    If Not SourceWindow.QuestionGroups("Door Panel") Is Nothing _
                    And SourceWindow.ProductType <> ProductTypes.SlidingPatioDoor Then
                        If Not SourceWindow.QuestionGroups("Door Panel").Questions("Steel Slab Style") Is Nothing Then
                            ' An unanswered steel style clears panelpatternexists, which later
                            ' forces the invisible pattern image and skips the slab image.
                            If SourceWindow.QuestionGroups("Door Panel").Questions("Steel Slab Style").CurrentAnswerBackendName <> "Unanswered" Then
                                panelstyle = SourceWindow.QuestionGroups("Door Panel").Questions("Steel Slab Style").CurrentAnswerBackendName
                                'find executive panel
                                If panelstyle = "Executive Panel" Or _
                                   panelstyle = "Dynastie Moulding Pattern" Then ' this is executive panel
                                    If Not SourceWindow.QuestionGroups("Door Panel").Questions("Executive Panel") Is Nothing Then
                                        executivepaneldesign = SourceWindow.QuestionGroups("Door Panel").Questions("Executive Panel").CurrentAnswerBackendName
                                    End If
                                End If
                            Else
                                panelpatternexists = False
                            End If
                        End If
                    Else 'sidelite have their own props
                        'get panel style
                        If Not SourceWindow.QuestionGroups("Sidelite Panel") Is Nothing AndAlso _
                        Not SourceWindow.QuestionGroups("Sidelite Panel").Questions("Steel Sidelite Style") Is Nothing Then
                            ' Mirrors the door panel branch with the sidelite question names,
                            ' including the Unanswered check that clears panelpatternexists.
                            If SourceWindow.QuestionGroups("Sidelite Panel").Questions("Steel Sidelite Style").CurrentAnswerBackendName <> "Unanswered" Then
                                panelstyle = SourceWindow.QuestionGroups("Sidelite Panel").Questions("Steel Sidelite Style").CurrentAnswerBackendName
                                'find executive panel
                                If panelstyle = "Executive Panel" Or _
                                   panelstyle = "Dynastie Moulding Pattern" Then ' this is executive panel
                                    If Not SourceWindow.QuestionGroups("Sidelite Panel").Questions("Sidelite Executive Panel") Is Nothing Then
                                        executivepaneldesign = SourceWindow.QuestionGroups("Sidelite Panel").Questions("Sidelite Executive Panel").CurrentAnswerBackendName
                                    End If
                                End If
                            Else
                                panelpatternexists = False
                            End If
                        End If
                    End If

                Else 'Fiberglass Door

                    'Get the type
                    If Not SourceWindow.QuestionGroups("Door Panel") Is Nothing _
                    And SourceWindow.ProductType <> ProductTypes.SlidingPatioDoor Then
                        ' Fiberglass answers are taken without an Unanswered check, so
                        ' panelpatternexists stays True on this branch. The texture takes the
                        ' place of the executive design as the second lookup key.
                        If Not SourceWindow.QuestionGroups("Door Panel").Questions(qDOORPANELFIBERGLASSSLAB) Is Nothing Then
                            panelstyle = SourceWindow.QuestionGroups("Door Panel").Questions(qDOORPANELFIBERGLASSSLAB).CurrentAnswerBackendName
                            If Not SourceWindow.QuestionGroups("Door Panel").Questions(qDOORPANELFIBERGLASSSLABTEXTURE) Is Nothing Then
                                executivepaneldesign = SourceWindow.QuestionGroups("Door Panel").Questions(qDOORPANELFIBERGLASSSLABTEXTURE).CurrentAnswerBackendName
                            End If
                        End If
                    Else 'sidelite have their own props
                        'get panel style
                        If Not SourceWindow.QuestionGroups("Sidelite Panel") Is Nothing AndAlso _
                        Not SourceWindow.QuestionGroups("Sidelite Panel").Questions(qSIDELITEFIBERGLASSSLAB) Is Nothing Then
                            ' Sidelite fiberglass style and texture, used for sliding patio doors
                            ' or when no Door Panel group exists.
                            panelstyle = SourceWindow.QuestionGroups("Sidelite Panel").Questions(qSIDELITEFIBERGLASSSLAB).CurrentAnswerBackendName
                            If Not SourceWindow.QuestionGroups("Sidelite Panel").Questions(qSIDELITEFIBERGLASSSLABTEXTURE) Is Nothing Then
                                executivepaneldesign = SourceWindow.QuestionGroups("Sidelite Panel").Questions(qSIDELITEFIBERGLASSSLABTEXTURE).CurrentAnswerBackendName
                            End If
                        End If
                    End If

                End If

                'added the slab "Demo Door" notification
                Dim slabQuestionObj As Question = Nothing
                ' Any Demo Door answer whose backend name contains YES, in any case, adds the
                ' "Demo" display text.
                If Not SourceWindow.QuestionGroups(qgUNITTYPE) Is Nothing Then slabQuestionObj = SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Demo Door")
                If Not slabQuestionObj Is Nothing AndAlso slabQuestionObj.CurrentAnswerBackendName.ToUpper().Contains("YES") Then
                    'no more demo image, so just turn on the notation text.
                    pk_DrawPK.AddParameter("ADDDISPLAYTEXT", "Demo")
                End If

                'pick the correct slab image
                Dim dyanmicpatternimagename As String
                dyanmicpatternimagename = ""
                ' GetSlabImagePath returns a path with forward slashes. A blank or all-space
                ' result, or an unanswered steel style, skips the slab image.
                dyanmicpatternimagename = GetSlabImagePath(panelstyle, executivepaneldesign, IsFiberglassSlab(SourceWindow))
                If dyanmicpatternimagename.Replace(" ", "") <> "" And panelpatternexists = True Then
                    ' Forward slashes become backslashes. For example, "a/b.jpg" yields
                    ' "\\a\b.jpg" for Slab Image and the images folder plus "\a\b.jpg" for Slab
                    ' Image 1.
                    pk_DrawPK.AddParameter("Slab Image", "\\" & dyanmicpatternimagename.Replace("/", "\"))
                    pk_DrawPK.AddParameter("Slab Image 1", DataAccess.ConfiguratorImagesPath & "\" & dyanmicpatternimagename.Replace("/", "\"))
                    ' When the slab file exists on disk, the pattern gets the same placeholder
                    ' used for an invisible pattern. Otherwise it falls back to the entry door
                    ' image finder.
                    If File.Exists(DataAccess.ConfiguratorImagesPath & "\" & dyanmicpatternimagename.Replace("/", "\")) Then
                        pk_DrawPK.AddParameter("Pattern Image Name", "\\d.jpg")
                        pk_DrawPK.AddParameter("Pattern Image Name 1", "\\d.jpg")
                    Else

                        'image was not found revert to default
                        EntryDoorImageName = FindEntryDoorImageName(SourceWindow)
                        pk_DrawPK.AddParameter("Pattern Image Name", EntryDoorImageName)
                        pk_DrawPK.AddParameter("Pattern Image Name 1", EntryDoorImageName)
                    End If


                ElseIf panelpatternexists = True Then
                    'pick the dynamic pattern finder
                    EntryDoorImageName = FindEntryDoorImageName(SourceWindow)

                    ' An empty result from FindEntryDoorImageName falls back to the placeholder
                    ' pattern.
                    If EntryDoorImageName.Length > 0 Then
                        pk_DrawPK.AddParameter("Pattern Image Name", EntryDoorImageName)
                        pk_DrawPK.AddParameter("Pattern Image Name 1", EntryDoorImageName)
                    Else
                        pk_DrawPK.AddParameter("Pattern Image Name", "\\d.jpg")
                        pk_DrawPK.AddParameter("Pattern Image Name 1", "\\d.jpg")
                    End If

                Else
                    'pick a pattern image that is invisible
                    pk_DrawPK.AddParameter("Pattern Image Name", "\\d.jpg")
                    ' Reached only when a steel style question was answered Unanswered.
                    pk_DrawPK.AddParameter("Pattern Image Name 1", "\\d.jpg")
                End If


                'settle with the swings
                'swing value
                Dim swing As String = ""
                ' The Swing Orientation answer is the default. A product type name containing
                ' Inswing or Outswing overrides it, with Inswing checked first. With neither
                ' source the swing is an empty string.
                If Not SourceWindow.QuestionGroups(qgUNITTYPE) Is Nothing AndAlso _
                Not SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Swing Orientation") Is Nothing Then
                    swing = SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Swing Orientation").CurrentAnswerBackendName
                End If
                If InStr(CustomDrawString, "Inswing") > 0 Then
                    swing = "Inswing"
                Else
                    If InStr(CustomDrawString, "Outswing") > 0 Then
                        swing = "Outswing"
                    End If
                End If

                'Set the swing in the parametric
                pk_DrawPK.AddParameter("Swing", swing)

                'Provide an area for the Custom Drawing to input Default Values for Common Measurements
                If SourceWindow.ProductType = ProductTypes.VerticalPocketBifold Then
                    ' The vertical pocket bifold gets zero for every frame measurement. All other
                    ' types get the same fixed value for every measurement except a larger sill
                    ' thickness.
                    pk_DrawPK.AddParameter("Left Side", 0.0F)
                    pk_DrawPK.AddParameter("Right Side", 0.0F)
                    pk_DrawPK.AddParameter("Frame Side Thickness", 0.0F)
                    pk_DrawPK.AddParameter("Frame Head Thickness", 0.0F)
                    pk_DrawPK.AddParameter("Frame Sill Thickness", 0.0F)
                    pk_DrawPK.AddParameter("Common Side Thickness", 0.0F)
                Else
                    pk_DrawPK.AddParameter("Left Side", 0.8125F)
                    pk_DrawPK.AddParameter("Right Side", 0.8125F)
                    pk_DrawPK.AddParameter("Frame Side Thickness", 0.8125F)
                    pk_DrawPK.AddParameter("Frame Head Thickness", 0.8125F)
                    pk_DrawPK.AddParameter("Frame Sill Thickness", 2.6875F)
                    pk_DrawPK.AddParameter("Common Side Thickness", 0.8125F)
                End If

                ' Single and sidelight doors get one operation parameter and Double gets two.
                ' Triple and Quad fall to Case Else and add none.
                Select Case doortype
                    Case "Sidelite", "Sidelight"
                        pk_DrawPK.AddParameter("Operation 1", "None")

                    Case "Single"
                        pk_DrawPK.AddParameter("Operation 1", "None")

                    Case "Double"
                        pk_DrawPK.AddParameter("Operation 2", "None")
                        pk_DrawPK.AddParameter("Operation 1", "None")
                    Case Else

                End Select

                If Not IsNothing(pk_DrawPK) AndAlso Not IsNothing(pk_DrawPK) Then
                    Dim PrimeObjects As ArrayList
                    Dim oPrimeObject As Object
                    Dim oWindowLayerObject As Object
                    Dim oWindowLayers As New ArrayList

                    ' DrawMeLayers returns the primitives, and the layer list passed in is
                    ' iterated afterwards, so its contents come from that call. Both are appended
                    ' to the window's prime container, which was cleared earlier.
                    PrimeObjects = pk_DrawPK.DrawMeLayers(oWindowLayers)
                    For Each oPrimeObject In PrimeObjects
                        SourceWindow.oPC.AddPrime(oPrimeObject)
                    Next
                    For Each oWindowLayerObject In oWindowLayers
                        SourceWindow.oPC.AddLayer(oWindowLayerObject)
                    Next
                    ' The parametric's glass replaces the window's glass, so later code sees the
                    ' glass produced by this drawing.
                    SourceWindow.glass = pk_DrawPK.glass

                    ' Returning here confirms a completed custom drawing; the base Before hooks
                    ' then skip their own drawing.
                    Return True
                End If
            End If


        End If
    End Function

    ''' <summary>
    ''' Returns the glass count as a string, chosen by ProductTypeID. Each lookup falls back to "1"
    ''' when its group or question is missing, and SGD and unlisted types always get "1". The
    ''' answer's backend name is returned as-is, without numeric conversion.
    ''' </summary>
    Private Function GenerateWindowParametricString(ByVal oW As Window) As String
        GenerateWindowParametricString = ""

        Select Case oW.ProductTypeID
            Case ProductTypes.SGD
                GenerateWindowParametricString = "1"

            Case ProductTypes.TwoPanelPatio, _
                 ProductTypes.ThreePanelPatio, _
                 ProductTypes.SingleHungPatioDoor, _
                 ProductTypes.Dutchdoor
                If Not oW.QuestionGroups("Sidelite Panel") Is Nothing Then
                    If Not oW.QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Quantity") Is Nothing Then
                        ' Appending to the initial empty string yields just the sidelite answer's
                        ' backend name.
                        GenerateWindowParametricString += oW.QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Quantity").CurrentAnswerBackendName
                    Else
                        GenerateWindowParametricString += "1"
                    End If
                Else
                    GenerateWindowParametricString += "1"
                End If
                Exit Function

            Case ProductTypes.FourPanelPatio, _
            ProductTypes.FullView, _
            ProductTypes.GardenDoor
                ' Four panel patio, full view and garden doors read the Door Panel "Glass
                ' Quantity" answer instead of the sidelite one.
                If Not oW.QuestionGroups("Door Panel") Is Nothing Then
                    If Not oW.QuestionGroups("Door Panel").Questions("Glass Quantity") Is Nothing Then
                        Dim strSgdType As String = ""

                        GenerateWindowParametricString = oW.QuestionGroups("Door Panel").Questions("Glass Quantity").CurrentAnswerBackendName

                    Else
                        GenerateWindowParametricString = "1"
                    End If
                Else
                    GenerateWindowParametricString = "1"
                End If
                Exit Function


            ' French doors use the same Door Panel "Glass Quantity" lookup, with "1" when the
            ' group or question is missing.
            Case ProductTypes.FrenchDoor
                If Not oW.QuestionGroups("Door Panel") Is Nothing Then
                    If Not oW.QuestionGroups("Door Panel").Questions("Glass Quantity") Is Nothing Then
                        Dim strSgdType As String = ""

                        GenerateWindowParametricString = oW.QuestionGroups("Door Panel").Questions("Glass Quantity").CurrentAnswerBackendName

                    Else
                        GenerateWindowParametricString = "1"
                    End If
                Else
                    GenerateWindowParametricString = "1"
                End If
                Exit Function

            ' Both craftsman variants follow the same Door Panel lookup and fallback.
            Case ProductTypes.CraftsmanDoor, _
                 ProductTypes.CraftsmanDoorWithClassroom
                If Not oW.QuestionGroups("Door Panel") Is Nothing Then
                    If Not oW.QuestionGroups("Door Panel").Questions("Glass Quantity") Is Nothing Then
                        Dim strSgdType As String = ""

                        GenerateWindowParametricString = oW.QuestionGroups("Door Panel").Questions("Glass Quantity").CurrentAnswerBackendName

                    Else
                        GenerateWindowParametricString = "1"
                    End If
                Else
                    GenerateWindowParametricString = "1"
                End If
                Exit Function

            ' Windsor and BigBoyDoor also read the Door Panel glass quantity and default to "1".
            Case ProductTypes.Windsor, _
                 ProductTypes.BigBoyDoor
                If Not oW.QuestionGroups("Door Panel") Is Nothing Then
                    If Not oW.QuestionGroups("Door Panel").Questions("Glass Quantity") Is Nothing Then
                        Dim strSgdType As String = ""

                        GenerateWindowParametricString = oW.QuestionGroups("Door Panel").Questions("Glass Quantity").CurrentAnswerBackendName

                    Else
                        GenerateWindowParametricString = "1"
                    End If
                Else
                    GenerateWindowParametricString = "1"
                End If
                Exit Function

            Case Else
                ' Any other product type, including the entry doors drawn above unless listed,
                ' reports a single glass.
                GenerateWindowParametricString = "1"
        End Select

    End Function

End Class
