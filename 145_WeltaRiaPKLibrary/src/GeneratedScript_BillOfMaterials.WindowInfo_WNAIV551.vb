' Captures, once at construction, the configuration of one window: its product type and series ID,
' the backend answer names of thirteen questions across five question groups, and the Call Width,
' Panel Height and Panel Width dimensions. The constructor stores the window and then calls seven
' Init methods in turn; each returns immediately when the window is Nothing, leaving every field
' at its declared default. Questions missing from the window's own groups are looked up on the
' parent window, while dimensions are read from the window alone. No Init method reads a field
' another one writes, so their order does not change the outcome.
Imports ZALDETIA.Components
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services
Imports ZALDETIA.Protocols
Imports ZALDETIA.BusinessLayer
Imports WeltaRia.Util
Imports WeltaRia.Reporting

Imports WeltaRia.DataAccessInterface
Imports WeltaRia.DynamicData
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Private Class WindowInfo_WNAIV551
        ''' <summary>
        ''' Set only by the constructor; every Init method below depends on it and treats Nothing as
        ''' having nothing to read.
        ''' </summary>
        Public oWindow As AWindow

        Public iSeriesID As Integer
        ''' <summary>
        ''' ProductTypes.M and a series ID of 0 are what remain when no window is supplied.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.M

        ''' <summary>
        ''' There are thirteen flag pairs; in each, the CFNotSet_ field is declared True and its CF_
        ''' partner starts at the Boolean default of False.
        ''' </summary>
        Public CFNotSet_IsSlabCallWidth12 As Boolean = True
        Public CF_IsSlabCallWidth12 As Boolean

        Public CFNotSet_IsSlabCallWidth14 As Boolean = True
        Public CF_IsSlabCallWidth14 As Boolean

        Public CFNotSet_IsSlabCallWidth24 As Boolean = True
        Public CF_IsSlabCallWidth24 As Boolean

        Public CFNotSet_IsSlabCallWidth28 As Boolean = True
        Public CF_IsSlabCallWidth28 As Boolean

        Public CFNotSet_IsSlabCallWidth29 As Boolean = True
        Public CF_IsSlabCallWidth29 As Boolean

        Public CFNotSet_IsSlabCallWidth30 As Boolean = True
        Public CF_IsSlabCallWidth30 As Boolean

        Public CFNotSet_IsSlabCallWidth32 As Boolean = True
        Public CF_IsSlabCallWidth32 As Boolean

        Public CFNotSet_IsSlabCallWidth34 As Boolean = True
        Public CF_IsSlabCallWidth34 As Boolean

        Public CFNotSet_IsSlabCallWidth36 As Boolean = True
        Public CF_IsSlabCallWidth36 As Boolean

        Public CFNotSet_IsSlabCallWidth35 As Boolean = True
        Public CF_IsSlabCallWidth35 As Boolean

        Public CFNotSet_IsSlabCallWidth42 As Boolean = True
        Public CF_IsSlabCallWidth42 As Boolean

        Public CFNotSet_AcI621Cf As Boolean = True
        Public CF_AcI621Cf As Boolean

        Public CFNotSet_AcI621Csa As Boolean = True
        Public CF_AcI621Csa As Boolean


        ''' <summary>
        ''' In each pair, the Q field holds the Question that was found and the matching QV field
        ''' holds that question's answer backend name, copied at construction, or Nothing when the
        ''' question was found neither on this window nor on its parent.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        Public QV2_UnitType_SlabMaterialAnswer As String
        Public Q20_UnitType_FireRatedDoor As Question
        Public QV20_UnitType_FireRatedDoorAnswer As String
        Public Q22_UnitType_FiberglassDoorManufacturer As Question
        Public QV22_UnitType_FiberglassDoorManufacturerAnswer As String
        Public Group5_DoorPanel As QuestionGroup
        Public Q6_DoorPanel_SteelSlabStyle As Question
        Public QV6_DoorPanel_SteelSlabStyleAnswer As String
        Public Q7_DoorPanel_FiberglassSlabStyle As Question
        Public QV7_DoorPanel_FiberglassSlabStyleAnswer As String
        Public Q13_DoorPanel_FiberglassSlabTexture As Question
        Public QV13_DoorPanel_FiberglassSlabTextureAnswer As String
        Public Q19_DoorPanel_EdgeCapand18lockblock As Question
        Public QV19_DoorPanel_EdgeCapand18lockblockAnswer As String
        Public Group10_SidelitePanel As QuestionGroup
        Public Q11_SidelitePanel_SteelSideliteStyle As Question
        Public QV11_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q12_SidelitePanel_FiberglassSideliteStyle As Question
        Public QV12_SidelitePanel_FiberglassSideliteStyleAnswer As String
        Public Q14_SidelitePanel_FiberglassSideliteTexture As Question
        Public QV14_SidelitePanel_FiberglassSideliteTextureAnswer As String
        Public Group15_ColorFinish As QuestionGroup
        Public Q16_ColorFinish_Color As Question
        Public QV16_ColorFinish_ColorAnswer As String
        Public Group17_Hardware As QuestionGroup
        Public Q18_Hardware_HardwareType As Question
        Public QV18_Hardware_HardwareTypeAnswer As String
        Public Q21_Hardware_SlabPrepforDoorCloserPanicBar As Question
        Public QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer As String


        ''' <summary>
        ''' D3 keeps the Call Width answer as a backend-name string, while D8 looks up the same Call
        ''' Width dimension and keeps its numeric Value instead.
        ''' </summary>
        Public D3_CallWidth As Dimension
        Public DV3_CallWidthAnswer As String
        Public D4_PanelHeightFree As Dimension
        ''' <summary>
        ''' This remains -1.0F when no Panel Height dimension is found on the window, and likewise
        ''' for the other Single values declared with -1.0F.
        ''' </summary>
        Public DV4_PanelHeightValue As Single = -1.0F
        Public D8_CallWidthFree As Dimension
        Public DV8_CallWidthValue As Single = -1.0F
        Public D9_PanelWidthFree As Dimension
        Public DV9_PanelWidthValue As Single = -1.0F


        ''' <summary>
        ''' Copies the series ID and product type straight from the window; with no window, both
        ''' keep their declared defaults.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Return
            End If

            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iPType = Me.oWindow.ProductType
        End Sub


        ''' <summary>
        ''' Reads the three Unit Type questions. Each is first looked for in the window's own Unit
        ''' Type group; if that group is absent, all three stay Nothing and go to the parent lookup.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Return

            End If

            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")

            If Not Me.Group1_UnitType Is Nothing Then
                Me.Q2_UnitType_SlabMaterial = Me.Group1_UnitType.Questions("Slab Material")
                Me.Q20_UnitType_FireRatedDoor = Me.Group1_UnitType.Questions("Fire Rated Door")
                Me.Q22_UnitType_FiberglassDoorManufacturer = Me.Group1_UnitType.Questions("Fiberglass Door Manufacturer")
            End If

            ' The parent fallback is decided per question, so a question found locally is kept
            ' even when its siblings come from the parent. With no parent window, the local result
            ' is final.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' This local receives the group argument for every FindQuestion call in the block;
                ' afterward, only the question fields are read.
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q2_UnitType_SlabMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oGroup, Me.Q2_UnitType_SlabMaterial)
                End If

                If Me.Q20_UnitType_FireRatedDoor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Fire Rated Door", oGroup, Me.Q20_UnitType_FireRatedDoor)
                End If

                If Me.Q22_UnitType_FiberglassDoorManufacturer Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", oGroup, Me.Q22_UnitType_FiberglassDoorManufacturer)
                End If

            End If

            ' Example: if Slab Material exists on neither window, Q2 stays Nothing, this branch is
            ' skipped, and QV2 stays Nothing. The answer is read once here and is not refreshed
            ' later.
            If Not Me.Q2_UnitType_SlabMaterial Is Nothing Then
                Me.QV2_UnitType_SlabMaterialAnswer = Me.Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If

            If Not Me.Q20_UnitType_FireRatedDoor Is Nothing Then
                Me.QV20_UnitType_FireRatedDoorAnswer = Me.Q20_UnitType_FireRatedDoor.CurrentAnswerBackendName
            End If

            If Not Me.Q22_UnitType_FiberglassDoorManufacturer Is Nothing Then
                Me.QV22_UnitType_FiberglassDoorManufacturerAnswer = Me.Q22_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Return

            End If

            ' This follows the same pattern for the four Door Panel questions: a local group
            ' lookup, then a parent search for each question still missing, then the answer
            ' copies.
            Me.Group5_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")

            If Not Me.Group5_DoorPanel Is Nothing Then
                Me.Q6_DoorPanel_SteelSlabStyle = Me.Group5_DoorPanel.Questions("Steel Slab Style")
                Me.Q7_DoorPanel_FiberglassSlabStyle = Me.Group5_DoorPanel.Questions("Fiberglass Slab Style")
                Me.Q13_DoorPanel_FiberglassSlabTexture = Me.Group5_DoorPanel.Questions("Fiberglass Slab Texture")
                ' The doubled quote is Visual Basic's escape for a quote inside a string, so the
                ' key looked up contains 18 followed by a single double-quote character and then
                ' lock block.
                Me.Q19_DoorPanel_EdgeCapand18lockblock = Me.Group5_DoorPanel.Questions("Edge Cap and 18"" lock block")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q6_DoorPanel_SteelSlabStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Me.Q6_DoorPanel_SteelSlabStyle)
                End If

                If Me.Q7_DoorPanel_FiberglassSlabStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Style", oGroup, Me.Q7_DoorPanel_FiberglassSlabStyle)
                End If

                If Me.Q13_DoorPanel_FiberglassSlabTexture Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Texture", oGroup, Me.Q13_DoorPanel_FiberglassSlabTexture)
                End If

                If Me.Q19_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                    ' This uses the same escaped key as the local lookup above, so both searches
                    ' ask for the identical question name.
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", oGroup, Me.Q19_DoorPanel_EdgeCapand18lockblock)
                End If

            End If

            If Not Me.Q6_DoorPanel_SteelSlabStyle Is Nothing Then
                Me.QV6_DoorPanel_SteelSlabStyleAnswer = Me.Q6_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

            If Not Me.Q7_DoorPanel_FiberglassSlabStyle Is Nothing Then
                Me.QV7_DoorPanel_FiberglassSlabStyleAnswer = Me.Q7_DoorPanel_FiberglassSlabStyle.CurrentAnswerBackendName
            End If

            If Not Me.Q13_DoorPanel_FiberglassSlabTexture Is Nothing Then
                Me.QV13_DoorPanel_FiberglassSlabTextureAnswer = Me.Q13_DoorPanel_FiberglassSlabTexture.CurrentAnswerBackendName
            End If

            If Not Me.Q19_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                Me.QV19_DoorPanel_EdgeCapand18lockblockAnswer = Me.Q19_DoorPanel_EdgeCapand18lockblock.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then
                Return

            End If

            ' This follows the same three-step pattern for the Steel Sidelite Style, Fiberglass
            ' Sidelite Style and Fiberglass Sidelite Texture questions in the Sidelite Panel
            ' group.
            Me.Group10_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")

            If Not Me.Group10_SidelitePanel Is Nothing Then
                Me.Q11_SidelitePanel_SteelSideliteStyle = Me.Group10_SidelitePanel.Questions("Steel Sidelite Style")
                Me.Q12_SidelitePanel_FiberglassSideliteStyle = Me.Group10_SidelitePanel.Questions("Fiberglass Sidelite Style")
                Me.Q14_SidelitePanel_FiberglassSideliteTexture = Me.Group10_SidelitePanel.Questions("Fiberglass Sidelite Texture")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q11_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Me.Q11_SidelitePanel_SteelSideliteStyle)
                End If

                If Me.Q12_SidelitePanel_FiberglassSideliteStyle Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Style", oGroup, Me.Q12_SidelitePanel_FiberglassSideliteStyle)
                End If

                If Me.Q14_SidelitePanel_FiberglassSideliteTexture Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Texture", oGroup, Me.Q14_SidelitePanel_FiberglassSideliteTexture)
                End If

            End If

            If Not Me.Q11_SidelitePanel_SteelSideliteStyle Is Nothing Then
                Me.QV11_SidelitePanel_SteelSideliteStyleAnswer = Me.Q11_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

            If Not Me.Q12_SidelitePanel_FiberglassSideliteStyle Is Nothing Then
                Me.QV12_SidelitePanel_FiberglassSideliteStyleAnswer = Me.Q12_SidelitePanel_FiberglassSideliteStyle.CurrentAnswerBackendName
            End If

            If Not Me.Q14_SidelitePanel_FiberglassSideliteTexture Is Nothing Then
                Me.QV14_SidelitePanel_FiberglassSideliteTextureAnswer = Me.Q14_SidelitePanel_FiberglassSideliteTexture.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions4()
            If Me.oWindow Is Nothing Then
                Return

            End If

            ' The window's Color / Finish group is searched here, and the parent window is
            ' searched below only if this group is absent or has no Color question.
            Me.Group15_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")

            If Not Me.Group15_ColorFinish Is Nothing Then
                Me.Q16_ColorFinish_Color = Me.Group15_ColorFinish.Questions("Color")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q16_ColorFinish_Color Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Color", oGroup, Me.Q16_ColorFinish_Color)
                End If

            End If

            If Not Me.Q16_ColorFinish_Color Is Nothing Then
                Me.QV16_ColorFinish_ColorAnswer = Me.Q16_ColorFinish_Color.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCachingAttribute()>
        Private Sub InitQuestions5()
            If Me.oWindow Is Nothing Then
                Return

            End If

            ' The Hardware group supplies two questions; the slash in the second key is part of
            ' the literal name passed to both the local lookup and the parent search.
            Me.Group17_Hardware = Me.oWindow.QuestionGroups("Hardware")

            If Not Me.Group17_Hardware Is Nothing Then
                Me.Q18_Hardware_HardwareType = Me.Group17_Hardware.Questions("Hardware Type")
                Me.Q21_Hardware_SlabPrepforDoorCloserPanicBar = Me.Group17_Hardware.Questions("Slab Prep for Door Closer/Panic Bar")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing

                If Me.Q18_Hardware_HardwareType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oGroup, Me.Q18_Hardware_HardwareType)
                End If

                If Me.Q21_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Slab Prep for Door Closer/Panic Bar", oGroup, Me.Q21_Hardware_SlabPrepforDoorCloserPanicBar)
                End If

            End If

            If Not Me.Q18_Hardware_HardwareType Is Nothing Then
                Me.QV18_Hardware_HardwareTypeAnswer = Me.Q18_Hardware_HardwareType.CurrentAnswerBackendName
            End If

            If Not Me.Q21_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                Me.QV21_Hardware_SlabPrepforDoorCloserPanicBarAnswer = Me.Q21_Hardware_SlabPrepforDoorCloserPanicBar.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Dimensions are searched on this window only; unlike the questions above, there is no
        ''' parent fallback, so a dimension absent here leaves its field at its default.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then
                Return
            End If

            ' The field to fill is passed to FindDimension, and the Nothing check that follows
            ' decides whether an answer string is copied into DV3.
            Me.oWindow.FindDimension("Call Width", Me.D3_CallWidth)

            If Not Me.D3_CallWidth Is Nothing Then
                Me.DV3_CallWidthAnswer = Me.D3_CallWidth.CurrentAnswerBackendName
            End If

            ' When Panel Height is found, its Value replaces the -1.0F default; otherwise DV4
            ' keeps -1.0F.
            Me.oWindow.FindDimension("Panel Height", Me.D4_PanelHeightFree)

            If Not Me.D4_PanelHeightFree Is Nothing Then
                Me.DV4_PanelHeightValue = Me.D4_PanelHeightFree.Value
            End If

            ' This looks up Call Width a second time, keeping the numeric Value rather than the
            ' backend name that was read into DV3.
            Me.oWindow.FindDimension("Call Width", Me.D8_CallWidthFree)

            If Not Me.D8_CallWidthFree Is Nothing Then
                Me.DV8_CallWidthValue = Me.D8_CallWidthFree.Value
            End If

            Me.oWindow.FindDimension("Panel Width", Me.D9_PanelWidthFree)

            If Not Me.D9_PanelWidthFree Is Nothing Then
                Me.DV9_PanelWidthValue = Me.D9_PanelWidthFree.Value
            End If

        End Sub


        ''' <summary>
        ''' The window is stored before any Init call, because each Init method checks it first and
        ''' returns without a window.
        ''' </summary>
        <JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
            Me.InitQuestions4()
            Me.InitQuestions5()
            Me.InitDimensions()
        End Sub

    End Class

End Class
