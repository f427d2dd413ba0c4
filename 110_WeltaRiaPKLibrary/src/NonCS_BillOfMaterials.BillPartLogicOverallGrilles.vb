' Builds phantom grille bars that carry notch locations for a grille BOM. It also supplies
' template-part helpers and the typed record and list types the bill-of-materials code uses.
' GetOverallBarLocationPhantomBars walks the original grille BOM and turns each touching bar end
' into a notch through CreateNotchLocation. It sorts those notches by length into a horizontal set
' and a vertical set, then merges each set into the matching phantom bar, which it finds in the
' parsed grille BOM or adds there. FindAndSyncTemplatePart finds a template part and copies it
' through CopyTemplatePartProperties, and several of the list and record types keep their own
' script history list.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataLibrary
Imports ZALDETIA.Interface
Imports WeltaRia
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.PK40.ClassLibrary
Partial Public Class NonCS_BillOfMaterials
    Inherits VSAPKLibrary

#Region "Overall Grille Logic"

    ''' <summary>
    ''' Reads GrilleSettings.OriginalGrilleBOM and writes phantom bars into
    ''' GrilleSettings.ParsedGrilleBOM, creating that list when it is Nothing and a phantom bar is
    ''' needed. A phantom bar is only created or rebuilt for an orientation that produced at least
    ''' one notch, so a grille whose bars never touch leaves the parsed list unchanged.
    ''' </summary>
    Public Overridable Sub GetOverallBarLocationPhantomBars(ByRef GrilleSettings As GrilleBOMLogic.GrilleBOMSettings)
        Dim originalGrilleBOM As GrilleBOMLogic.GrilleBarBOMList = GrilleSettings.OriginalGrilleBOM

        ' With no original bars there are no notches to collect, so the parsed BOM is left exactly
        ' as it was.
        If originalGrilleBOM Is Nothing OrElse originalGrilleBOM.Count <= 0 Then Exit Sub

        Dim parsedHorizontalPhantomBar As GrilleBOMLogic.GrilleBarBom = Nothing
        Dim parsedVerticalPhantomBar As GrilleBOMLogic.GrilleBarBom = Nothing
        ' Notches are keyed by their Length, so .Values later yields them in ascending distance
        ' from the glass start. Assigning through the indexer replaces any earlier notch with the
        ' same Length, so two bar ends at the same offset leave a single notch.
        Dim horizontalNotchLocations As New Generic.SortedDictionary(Of Single, GrilleBOMLogic.NotchLocation)
        Dim verticalNotchLocations As New Generic.SortedDictionary(Of Single, GrilleBOMLogic.NotchLocation)
        Dim currentNotchLocation As GrilleBOMLogic.NotchLocation = Nothing

        'Get horizontal and vertical notches from original grille bar bom list
        For Each bom As GrilleBOMLogic.GrilleBarBom In originalGrilleBOM
            ' Entries without a ref GrilleBar are phantom bars themselves and contribute no
            ' notches.
            If bom.GrilleBar Is Nothing Then Continue For
            Select Case bom.BarType
                ' For a regular bar, the slope picks which phantom bar each touching end notches.
                ' A flat bar always notches the horizontal one. A start end notches the vertical
                ' one only when StartY > EndY, and an end end only when EndY > StartY. Example: a
                ' bar from Y=8 to Y=2 touching at both ends gives a vertical notch at its start
                ' and a horizontal notch at its end.
                Case GrilleBarTypes.gbtRegular
                    If bom.GrilleBar.StartTouch Then
                        ' A Y difference under 0.001 counts as flat, so tiny Single rounding
                        ' differences do not turn a level bar into a sloped one.
                        If Math.Abs(bom.StartY - bom.EndY) < 0.001 Then
                            currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawStartX, bom.GrilleBar.DrawStartY, GrilleBarTypes.gbtHorizonal)
                            horizontalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                        ElseIf bom.StartY > bom.EndY Then
                            currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawStartX, bom.GrilleBar.DrawStartY, GrilleBarTypes.gbtVertical)
                            verticalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                        Else
                            currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawStartX, bom.GrilleBar.DrawStartY, GrilleBarTypes.gbtHorizonal)
                            horizontalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                        End If
                    End If
                    If bom.GrilleBar.EndTouch Then
                        If Math.Abs(bom.StartY - bom.EndY) < 0.001 Then
                            currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawEndX, bom.GrilleBar.DrawEndY, GrilleBarTypes.gbtHorizonal)
                            horizontalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                        ElseIf bom.EndY > bom.StartY Then
                            currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawEndX, bom.GrilleBar.DrawEndY, GrilleBarTypes.gbtVertical)
                            verticalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                        Else
                            currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawEndX, bom.GrilleBar.DrawEndY, GrilleBarTypes.gbtHorizonal)
                            horizontalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                        End If
                    End If
                ' A horizontal bar meets the vertical phantom bar, so its touching end becomes a
                ' vertical notch. Because of the ElseIf, when both ends touch only the start end
                ' is recorded.
                Case GrilleBarTypes.gbtHorizonal
                    If bom.GrilleBar.StartTouch Then
                        currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawStartX, bom.GrilleBar.DrawStartY, GrilleBarTypes.gbtVertical)
                        verticalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                    ElseIf bom.GrilleBar.EndTouch Then
                        currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawEndX, bom.GrilleBar.DrawEndY, GrilleBarTypes.gbtVertical)
                        verticalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                    End If
                ' Mirror of the horizontal case: a touching vertical bar end becomes a notch on
                ' the horizontal phantom bar, again using only the start end when both ends touch.
                Case GrilleBarTypes.gbtVertical
                    If bom.GrilleBar.StartTouch Then
                        currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawStartX, bom.GrilleBar.DrawStartY, GrilleBarTypes.gbtHorizonal)
                        horizontalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                    ElseIf bom.GrilleBar.EndTouch Then
                        currentNotchLocation = CreateNotchLocation(bom, GrilleSettings, bom.GrilleBar.DrawEndX, bom.GrilleBar.DrawEndY, GrilleBarTypes.gbtHorizonal)
                        horizontalNotchLocations(currentNotchLocation.Length) = currentNotchLocation
                    End If
            End Select
        Next

        'Get existing phantom bar boms from parsed grille bom
        originalGrilleBOM = GrilleSettings.ParsedGrilleBOM
        ' From here originalGrilleBOM holds the parsed list, not the original one, and any new
        ' phantom bars below are added to it.
        If Not originalGrilleBOM Is Nothing AndAlso originalGrilleBOM.Count > 0 Then
            For Each bom As GrilleBOMLogic.GrilleBarBom In originalGrilleBOM
                If bom.GrilleBar Is Nothing Then     ' for phantom bars, there is no ref bar
                    ' If the parsed list holds several phantom bars of one orientation, the last
                    ' one found is the one that receives the notches.
                    Select Case bom.BarType
                        Case GrilleBarTypes.gbtHorizonal
                            parsedHorizontalPhantomBar = bom
                        Case GrilleBarTypes.gbtVertical
                            parsedVerticalPhantomBar = bom
                    End Select
                End If
            Next
        End If
        'Apply horizontal notch locations to parsed horizontal phantom bar
        If Not horizontalNotchLocations Is Nothing AndAlso horizontalNotchLocations.Count > 0 Then
            ' With no horizontal phantom bar in the parsed list, a new one is built across the
            ' daylight opening inside the coping offsets. Example: DOStartX 0, DOWidth 30,
            ' LeftSide 1 and RightSide 1 give X from 1 to 29, with both ends at Y = DOStartY +
            ' Sill.
            If parsedHorizontalPhantomBar Is Nothing Then
                parsedHorizontalPhantomBar = New GrilleBOMLogic.GrilleBarBom
                parsedHorizontalPhantomBar.Notches.Add(New GrilleBOMLogic.NotchLocation)
                parsedHorizontalPhantomBar.BarType = GrilleBarTypes.gbtHorizonal
                'sets the head and sill to provide a range to configure this bar
                parsedHorizontalPhantomBar.StartX = GrilleSettings.SourceGlass.DOStartX + GrilleSettings.Coping_Offset.LeftSide
                parsedHorizontalPhantomBar.StartY = GrilleSettings.SourceGlass.DOStartY + GrilleSettings.Coping_Offset.Sill
                parsedHorizontalPhantomBar.EndX = GrilleSettings.SourceGlass.DOStartX + GrilleSettings.SourceGlass.DOWidth - GrilleSettings.Coping_Offset.RightSide
                parsedHorizontalPhantomBar.EndY = GrilleSettings.SourceGlass.DOStartY + GrilleSettings.Coping_Offset.Sill
                ' Quantity 1 makes this a single bar, and Length is left at 0 here rather than
                ' derived from the X range.
                parsedHorizontalPhantomBar.Quantity = 1
                parsedHorizontalPhantomBar.Length = 0
                ' The parsed list may still be Nothing. It is created and stored back in
                ' GrilleSettings so the new bar remains reachable after the call.
                If originalGrilleBOM Is Nothing Then
                    originalGrilleBOM = New GrilleBOMLogic.GrilleBarBOMList
                    GrilleSettings.ParsedGrilleBOM = originalGrilleBOM
                End If
                originalGrilleBOM.Add(parsedHorizontalPhantomBar)
            End If
            ' Existing notches whose ref bar touches at its start are merged into the new set by
            ' Length, so an existing notch replaces a new one of equal Length. Notches without a
            ' ref bar, or whose ref bar does not touch at its start, are dropped.
            For Each existingNotchlocation As GrilleBOMLogic.NotchLocation In parsedHorizontalPhantomBar.Notches
                If Not existingNotchlocation.GrilleBar Is Nothing AndAlso existingNotchlocation.GrilleBar.StartTouch Then
                    horizontalNotchLocations(existingNotchlocation.Length) = existingNotchlocation
                End If
            Next
            ' The notch list is replaced rather than appended to, so the phantom bar ends up
            ' holding exactly the merged set in ascending Length order.
            parsedHorizontalPhantomBar.Notches = New GrilleBOMLogic.NotchLocationList
            For Each notchlocation As GrilleBOMLogic.NotchLocation In horizontalNotchLocations.Values
                parsedHorizontalPhantomBar.Notches.Add(notchlocation)
            Next
        End If

        'Apply vertical notch locations to parsed vertical phantom bar
        If Not verticalNotchLocations Is Nothing AndAlso verticalNotchLocations.Count > 0 Then
            ' Built like the horizontal phantom bar, but it also spans Y from DOStartY + Sill to
            ' DOStartY + DOHeight - Head. For example, DOStartY 0, DOHeight 40, Sill 2 and Head 3
            ' give Y from 2 to 37.
            If parsedVerticalPhantomBar Is Nothing Then
                parsedVerticalPhantomBar = New GrilleBOMLogic.GrilleBarBom
                parsedVerticalPhantomBar = New GrilleBOMLogic.GrilleBarBom
                parsedVerticalPhantomBar.Notches.Add(New GrilleBOMLogic.NotchLocation)

                parsedVerticalPhantomBar.BarType = GrilleBarTypes.gbtVertical
                'sets the head and sill to provide a range to configure this bar
                parsedVerticalPhantomBar.StartX = GrilleSettings.SourceGlass.DOStartX + GrilleSettings.Coping_Offset.LeftSide
                parsedVerticalPhantomBar.StartY = GrilleSettings.SourceGlass.DOStartY + GrilleSettings.Coping_Offset.Sill
                'adjust the end position by the head
                parsedVerticalPhantomBar.EndX = GrilleSettings.SourceGlass.DOStartX + GrilleSettings.SourceGlass.DOWidth - GrilleSettings.Coping_Offset.RightSide
                parsedVerticalPhantomBar.EndY = GrilleSettings.SourceGlass.DOStartY + GrilleSettings.SourceGlass.DOHeight - GrilleSettings.Coping_Offset.Head
                parsedVerticalPhantomBar.Quantity = 1
                parsedVerticalPhantomBar.Length = 0
                If originalGrilleBOM Is Nothing Then
                    originalGrilleBOM = New GrilleBOMLogic.GrilleBarBOMList
                    GrilleSettings.ParsedGrilleBOM = originalGrilleBOM
                End If
                originalGrilleBOM.Add(parsedVerticalPhantomBar)
            End If
            ' Same merge rule as for horizontal notches: an existing notch with a start-touching
            ' ref bar overrides a new notch of equal Length, and all other existing notches are
            ' discarded.
            For Each existingNotchlocation As GrilleBOMLogic.NotchLocation In parsedVerticalPhantomBar.Notches
                If Not existingNotchlocation.GrilleBar Is Nothing AndAlso existingNotchlocation.GrilleBar.StartTouch Then
                    verticalNotchLocations(existingNotchlocation.Length) = existingNotchlocation
                End If
            Next
            parsedVerticalPhantomBar.Notches = New GrilleBOMLogic.NotchLocationList
            For Each notchlocation As GrilleBOMLogic.NotchLocation In verticalNotchLocations.Values
                parsedVerticalPhantomBar.Notches.Add(notchlocation)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds one notch at (NotchX, NotchY) measured from the glass origin (DOStartX + LeftSide,
    ''' DOStartY + Sill). Length is the offset along the chosen axis minus half the T-intersection
    ''' stem thickness. NotchWidth is twice the gap between that Length and the straight-line
    ''' distance from the origin to the notch centre.
    ''' </summary>
    Private Function CreateNotchLocation(ByVal SourceGrilleBarBom As GrilleBOMLogic.GrilleBarBom, ByVal GrilleSettings As GrilleBOMLogic.GrilleBOMSettings, ByVal NotchX As Single, ByVal NotchY As Single, ByVal Orientation As GrilleBarTypes) As GrilleBOMLogic.NotchLocation
        Dim notchlocation As New GrilleBOMLogic.NotchLocation
        Dim startX As Single = 0
        Dim startY As Single = 0

        startX = GrilleSettings.SourceGlass.DOStartX + GrilleSettings.Coping_Offset.LeftSide
        startY = GrilleSettings.SourceGlass.DOStartY + GrilleSettings.Coping_Offset.Sill

        notchlocation.X = NotchX
        notchlocation.Y = NotchY

        ' Only horizontal and vertical orientations set Length. Any other value leaves Length
        ' untouched here, and the NotchWidth formula still uses it.
        Select Case Orientation
            Case GrilleBarTypes.gbtHorizonal
                ' Example: origin (11, 22), notch at (15, 22), stem thickness 0.5. Length = 4 -
                ' 0.25 = 3.75, the centre point is (4, 0) at distance 4, so NotchWidth = 2 * |4 -
                ' 3.75| = 0.5. For a notch on the axis, the width equals the stem thickness.
                notchlocation.Length = (NotchX - startX) - GrilleSettings.Stem_Thickness_T_Intersection / 2
            Case GrilleBarTypes.gbtVertical
                notchlocation.Length = (NotchY - startY) - GrilleSettings.Stem_Thickness_T_Intersection / 2
        End Select

        ' notch center point relative to the glass
        notchlocation.NotchCenterP = New WeltaRia.Point(NotchX - startX, NotchY - startY)

        ' Now we use the calculation to calc the cutting in inches
        notchlocation.NotchWidth = 2 * Math.Abs(Math.Sqrt(Math.Pow(notchlocation.NotchCenterP.X, 2) + Math.Pow(notchlocation.NotchCenterP.Y, 2)) - notchlocation.Length)

        'set the ref bar for this notch location
        notchlocation.GrilleBar = SourceGrilleBarBom.GrilleBar
        ' The ref bar stored on the notch is what the merge step checks for StartTouch when this
        ' notch is later found on an existing phantom bar.
        Return notchlocation
    End Function

#End Region

#Region "Helper Methods"

    ''' <summary>
    ''' Returns True only when a template part is found and copied into oPart; otherwise oPart is
    ''' left untouched and False is returned. A Nothing SourceBOM simply returns False.
    ''' </summary>
    Public Overridable Function FindAndSyncTemplatePart(ByVal SourceBOM As MultilevelBom, ByRef oPart As MultilevelBomPart, ByVal FindDescription As String) As Boolean
        Dim bRetCode As Boolean = False
        If Not SourceBOM Is Nothing Then
            For Each tempPart As MultilevelBomPart In SourceBOM.Parts
                ' String.Contains is case-sensitive, and an empty FindDescription matches the
                ' first part whose description contains "Template".
                If tempPart.Description.Contains("Template") AndAlso tempPart.Description.Contains(FindDescription) Then
                    CopyTemplatePartProperties(tempPart, oPart)
                    ' Every occurrence of "Template" is removed from the copied description, and
                    ' the result is trimmed, e.g. "Template Sash Lock" becomes "Sash Lock".
                    oPart.Description = oPart.Description.Replace("Template", "").Trim
                    bRetCode = True
                    ' Only the first matching part in list order is used, even if later parts also
                    ' match.
                    Exit For
                End If
            Next
        End If
        Return bRetCode
    End Function

    ''' <summary>
    ''' Copies description, ID, instructions and the ordering flags from TemplatePart onto
    ''' TargetPart. TemplatePart must not be Nothing, since its members are read directly.
    ''' </summary>
    Public Overridable Sub CopyTemplatePartProperties(ByVal TemplatePart As MultilevelBomPart, ByRef TargetPart As MultilevelBomPart)
        ' Because TargetPart is ByRef, a part created here is handed back to the caller, and
        ' through FindAndSyncTemplatePart's ByRef oPart to its caller as well.
        If TargetPart Is Nothing Then TargetPart = New MultilevelBomPart
        TargetPart.Description = TemplatePart.Description
        TargetPart.ID = TemplatePart.ID
        ' Instructions are appended as new objects to the target's existing list. Instructions
        ' already on the target stay, a second call adds the set again, and editing a copied
        ' instruction leaves the template's instruction unchanged.
        For Each instruction As MultilevelBomInstruction In TemplatePart.Instructions
            TargetPart.Instructions.Add(New MultilevelBomInstruction(instruction.Name, instruction.Value, instruction.InstructionType))
        Next
        TargetPart.IsReplacement = TemplatePart.IsReplacement
        TargetPart.LotNumber = TemplatePart.LotNumber
        TargetPart.Machine = TemplatePart.Machine
        TargetPart.NewLot = TemplatePart.NewLot
        TargetPart.Purchased = TemplatePart.Purchased
        TargetPart.SpecialOrder = TemplatePart.SpecialOrder
        TargetPart.WarehouseLocation = TemplatePart.WarehouseLocation
        TargetPart.WorkCenter = TemplatePart.WorkCenter
    End Sub

    ''' <summary>
    ''' Carries the context objects a BOM lookup works against. Every constructor first calls
    ''' Me.New(), which zeroes all fields, so any reference not set stays Nothing and any integer
    ''' not set stays 0.
    ''' </summary>
    Public Structure BOMLookupRoutineAttributes
        Public ReferenceLibrary As WeltaRia.MIREVELLibrary
        Public ReferenceCommon As WeltaRia.MIREVELCommon
        Public ReferenceWindow As WeltaRia.AWindow
        Public ReferenceWindowset As WeltaRia.AWindowset
        Public ReferenceMull As WeltaRia.Mull
        Public ParentAssemblyID As Integer
        Public ParentAssemblyPartID As Integer
        ' the assembly and instruction GetOtherAssemblyInstructionValue last read, for the history log
        Public OtherAssemblyName As String
        Public OtherInstructionName As String

        ''' <summary>
        ''' These window-only and windowset constructors set just the given references;
        ''' ParentAssemblyID, common, library and mull keep their zeroed defaults.
        ''' </summary>
        Public Sub New(ByVal NewReferenceWindow As WeltaRia.AWindow)
            Me.New()
            Me.ReferenceWindow = NewReferenceWindow
        End Sub

        Public Sub New(ByVal NewReferenceWindowset As WeltaRia.AWindowset)
            Me.New()
            Me.ReferenceWindowset = NewReferenceWindowset
        End Sub

        Public Sub New(ByVal NewReferenceWindow As WeltaRia.AWindow, ByVal NewReferenceWindowset As WeltaRia.AWindowset)
            Me.New()
            Me.ReferenceWindow = NewReferenceWindow
            Me.ReferenceWindowset = NewReferenceWindowset
        End Sub

        ''' <summary>
        ''' Window-based constructors take the windowset, common and library from the window itself,
        ''' so ReferenceWindow must not be Nothing.
        ''' </summary>
        Public Sub New(ByVal ReferenceWindow As WeltaRia.AWindow, ByVal ParentAssemblyID As Integer, ByVal ParentPartID As Integer)
            Me.New()
            Me.ParentAssemblyID = ParentAssemblyID
            Me.ParentAssemblyPartID = ParentPartID
            Me.ReferenceWindow = ReferenceWindow
            Me.ReferenceWindowset = ReferenceWindow.ParentWindowset
            Me.ReferenceCommon = ReferenceWindow.ParentCommon
            Me.ReferenceLibrary = ReferenceWindow.LibraryObject()
            Me.ReferenceMull = Nothing
        End Sub

        ''' <summary>
        ''' Same as the three-argument window form, with ParentAssemblyPartID fixed at 0.
        ''' </summary>
        Public Sub New(ByVal ReferenceWindow As WeltaRia.AWindow, ByVal ParentAssemblyID As Integer)
            Me.New()
            Me.ParentAssemblyID = ParentAssemblyID
            Me.ParentAssemblyPartID = 0
            Me.ReferenceWindow = ReferenceWindow
            Me.ReferenceWindowset = ReferenceWindow.ParentWindowset
            Me.ReferenceCommon = ReferenceWindow.ParentCommon
            Me.ReferenceLibrary = ReferenceWindow.LibraryObject()
            Me.ReferenceMull = Nothing
        End Sub

        ''' <summary>
        ''' Common-based constructors take the library from ReferenceCommon and leave window and
        ''' windowset Nothing, so ReferenceCommon must not be Nothing.
        ''' </summary>
        Public Sub New(ByVal ReferenceCommon As WeltaRia.MIREVELCommon, ByVal ParentAssemblyID As Integer, ByVal ParentPartID As Integer)
            Me.New()
            Me.ParentAssemblyID = ParentAssemblyID
            Me.ParentAssemblyPartID = ParentPartID
            Me.ReferenceCommon = ReferenceCommon
            Me.ReferenceLibrary = ReferenceCommon.LibraryObject()
            Me.ReferenceWindow = Nothing
            Me.ReferenceWindowset = Nothing
            Me.ReferenceMull = Nothing
        End Sub

        ''' <summary>
        ''' Same as the three-argument common form with ParentAssemblyPartID 0; ReferenceMull is
        ''' already Nothing from Me.New().
        ''' </summary>
        Public Sub New(ByVal ReferenceCommon As WeltaRia.MIREVELCommon, ByVal ParentAssemblyID As Integer)
            Me.New()
            Me.ParentAssemblyID = ParentAssemblyID
            Me.ParentAssemblyPartID = 0
            Me.ReferenceCommon = ReferenceCommon
            Me.ReferenceLibrary = ReferenceCommon.LibraryObject()
            Me.ReferenceWindow = Nothing
            Me.ReferenceWindowset = Nothing
        End Sub

        ''' <summary>
        ''' Mull-based constructors are the common-based ones plus ReferenceMull, and still need a
        ''' non-Nothing ReferenceCommon.
        ''' </summary>
        Public Sub New(ByVal ReferenceMull As WeltaRia.Mull, ByVal ReferenceCommon As WeltaRia.MIREVELCommon, ByVal ParentAssemblyID As Integer, ByVal ParentPartID As Integer)
            Me.New()
            Me.ParentAssemblyID = ParentAssemblyID
            Me.ParentAssemblyPartID = ParentPartID
            Me.ReferenceCommon = ReferenceCommon
            Me.ReferenceLibrary = ReferenceCommon.LibraryObject()
            Me.ReferenceWindow = Nothing
            Me.ReferenceWindowset = Nothing
            Me.ReferenceMull = ReferenceMull
        End Sub

        Public Sub New(ByVal ReferenceMull As WeltaRia.Mull, ByVal ReferenceCommon As WeltaRia.MIREVELCommon, ByVal ParentAssemblyID As Integer)
            Me.New()
            Me.ParentAssemblyID = ParentAssemblyID
            Me.ParentAssemblyPartID = 0
            Me.ReferenceCommon = ReferenceCommon
            Me.ReferenceLibrary = ReferenceCommon.LibraryObject()
            Me.ReferenceWindow = Nothing
            Me.ReferenceWindowset = Nothing
            Me.ReferenceMull = ReferenceMull
        End Sub


    End Structure

#End Region

#Region "Object Mirrors"

#Region "Class UnitOfMeasureList"
    ''' <summary>
    ''' Typed list over CollectionBase. Add accepts only UnitOfMeasure, which keeps the DirectCast
    ''' in Item and the casts in both lookups valid.
    ''' </summary>
    Public Class UnitOfMeasureList

        Inherits CollectionBase

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

        Public Default Overridable ReadOnly Property Item(ByVal index As Integer) As NonCS_BillOfMaterials.UnitOfMeasure
            Get
                Return DirectCast(List(index), NonCS_BillOfMaterials.UnitOfMeasure)
            End Get
        End Property

        Public Sub Add(ByVal UOM As NonCS_BillOfMaterials.UnitOfMeasure)
            List.Add(UOM)
        End Sub

        ''' <summary>
        ''' Linear scan that returns the first unit with the given ID, or Nothing when the list is
        ''' empty or no unit matches; with duplicate IDs, the earliest added wins.
        ''' </summary>
        Public Function GetUnitOfMeasureByID(ByVal ID As Integer) As NonCS_BillOfMaterials.UnitOfMeasure
            Dim result As NonCS_BillOfMaterials.UnitOfMeasure = Nothing
            If Not List Is Nothing AndAlso List.Count > 0 Then
                For Each tempUOM As NonCS_BillOfMaterials.UnitOfMeasure In List
                    If tempUOM.ID = ID Then result = tempUOM : Exit For
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same scan as GetUnitOfMeasureByID, matching on Name instead; the first unit with an
        ''' equal name is returned, otherwise Nothing.
        ''' </summary>
        Public Function GetUnitOfMeasureByName(ByVal Name As String) As NonCS_BillOfMaterials.UnitOfMeasure
            Dim result As NonCS_BillOfMaterials.UnitOfMeasure = Nothing
            If Not List Is Nothing AndAlso List.Count > 0 Then
                For Each tempUOM As NonCS_BillOfMaterials.UnitOfMeasure In List
                    If tempUOM.Name = Name Then result = tempUOM : Exit For
                Next
            End If
            Return result
        End Function
    End Class
#End Region

#Region "Class UnitOfMeasure"
    ''' <summary>
    ''' Record of a unit's ID, Name, Type, Description and UOMType, filled by one of the two
    ''' constructors and editable through the properties afterwards.
    ''' </summary>
    Public Class UnitOfMeasure

        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal value As Integer)
                m_iID = value
            End Set
        End Property

        Private m_sName As String
        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property

        Private m_iType As Integer
        Public Property Type() As Integer
            Get
                Return m_iType
            End Get
            Set(ByVal value As Integer)
                m_iType = value
            End Set
        End Property

        Private m_sDescription As String
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property

        Private m_iUOMType As Integer
        Public Property UOMType() As Integer
            Get
                Return m_iUOMType
            End Get
            Set(ByVal value As Integer)
                m_iUOMType = value
            End Set
        End Property

        Public Sub New(ByVal iID As Integer, ByVal sName As String, ByVal iType As Integer, ByVal sDescription As String, ByVal iUOMType As Integer)
            m_iID = iID
            m_sName = sName
            m_iType = iType
            m_sDescription = sDescription
            m_iUOMType = iUOMType
        End Sub

        ''' <summary>
        ''' Without an explicit description, the name is reused as the description, so Description
        ''' is never left Nothing when a name is given.
        ''' </summary>
        Public Sub New(ByVal iID As Integer, ByVal sName As String, ByVal iType As Integer, ByVal iUOMType As Integer)
            m_iID = iID
            m_sName = sName
            m_iType = iType
            m_sDescription = m_sName
            m_iUOMType = iUOMType
        End Sub


    End Class
#End Region

#Region "Class BOMAssemblyList"
    ''' <summary>
    ''' ArrayList of BOMAssembly with typed Add, Remove, Item and IndexOf plus its own script
    ''' history. The untyped ArrayList members remain callable, and Item throws InvalidCastException
    ''' for any non-assembly stored through them.
    ''' </summary>
    Public Class BOMAssemblyList

        Inherits ArrayList
        Implements IPkScriptHistory

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region "Functional Methods"

        ''' <summary>
        ''' Returns the index at which the assembly was appended, as ArrayList.Add does.
        ''' </summary>
        Public Function Add(ByVal value As NonCS_BillOfMaterials.BOMAssembly) As Integer
            Return MyBase.Add(value)
        End Function

        Public Overloads Sub Remove(ByVal obj As NonCS_BillOfMaterials.BOMAssembly)
            MyBase.Remove(obj)
        End Sub

        Default Public Overloads Property Item(ByVal index As Integer) As NonCS_BillOfMaterials.BOMAssembly
            Get
                Return DirectCast(MyBase.Item(index), NonCS_BillOfMaterials.BOMAssembly)
            End Get
            Set(ByVal Value As NonCS_BillOfMaterials.BOMAssembly)
                MyBase.Item(index) = Value
            End Set
        End Property

        Public Function IndexOf(ByVal value As NonCS_BillOfMaterials.BOMAssembly) As Integer
            Return MyBase.IndexOf(value)
        End Function

#End Region

#Region "Script History Methods and Variables"
        Public Sub AddHistoryEntry(ByVal entry As CommonLibrary.IPkScriptHistoryEntry) Implements CommonLibrary.IPkScriptHistory.AddHistoryEntry
            ScriptHistory.Add(entry)
        End Sub

        ''' <summary>
        ''' Returns only this list's own history; the histories of the assemblies it holds are not
        ''' merged in.
        ''' </summary>
        Public Function GetMergedScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.GetMergedScriptHistory
            Return ScriptHistory
        End Function

        ''' <summary>
        ''' Each list instance starts with its own history named "AssemblyList History"; the
        ''' ScriptHistory setter can replace it, after which AddHistoryEntry writes to the new list.
        ''' </summary>
        Private m_oScriptHistory As CommonLibrary.PkScriptHistoryList = New CommonLibrary.PkScriptHistoryList("AssemblyList History")
        Public Property ScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.ScriptHistory
            Get
                Return m_oScriptHistory
            End Get
            Set(ByVal value As CommonLibrary.PkScriptHistoryList)
                m_oScriptHistory = value
            End Set
        End Property

#End Region

    End Class
#End Region

#Region "Class BOMAssembly"
    ''' <summary>
    ''' Node of an assembly tree. ChildAssemblies, Instructions, Parts and RoutingCodes start as
    ''' Nothing and must be assigned before use, and Order drives sorting through CompareTo.
    ''' </summary>
    Public Class BOMAssembly

        Implements IComparable
        Implements IPkScriptHistory


#Region "Constructor"
        Public Sub New()
        End Sub
#End Region

#Region "Properites"

        Private sName As String
        Public Property Name() As String
            Get
                Return sName
            End Get
            Set(ByVal value As String)
                sName = value
            End Set
        End Property

        Private oType As BomAssemblyTypes
        Public Property Type() As BomAssemblyTypes
            Get
                Return oType
            End Get
            Set(ByVal value As BomAssemblyTypes)
                oType = value
            End Set
        End Property

        Private iOrder As Integer
        Public Property Order() As Integer
            Get
                Return iOrder
            End Get
            Set(ByVal value As Integer)
                iOrder = value
            End Set
        End Property

        Private bSpecialOrder As Boolean
        Public Property SpecialOrder() As Boolean
            Get
                Return bSpecialOrder
            End Get
            Set(ByVal Value As Boolean)
                bSpecialOrder = Value
            End Set
        End Property

        Private bPurchased As Boolean
        Public Property Purchased() As Boolean
            Get
                Return bPurchased
            End Get
            Set(ByVal Value As Boolean)
                bPurchased = Value
            End Set
        End Property

        Private oChildAssemblies As BOMAssemblyList
        Public Property ChildAssemblies() As BOMAssemblyList
            Get
                Return oChildAssemblies
            End Get
            Set(ByVal Value As BOMAssemblyList)
                oChildAssemblies = Value
            End Set
        End Property

        Private oInstructions As BOMInstructionList
        Public Property Instructions() As BOMInstructionList
            Get
                Return oInstructions
            End Get
            Set(ByVal Value As BOMInstructionList)
                oInstructions = Value
            End Set
        End Property

        Private oParts As BOMPartList
        Public Property Parts() As BOMPartList
            Get
                Return oParts
            End Get
            Set(ByVal Value As BOMPartList)
                oParts = Value
            End Set
        End Property

        Private oRoutingCodes As BOMRoutingCodeList
        Public Property RoutingCodes() As BOMRoutingCodeList
            Get
                Return oRoutingCodes
            End Get
            Set(ByVal value As BOMRoutingCodeList)
                oRoutingCodes = value
            End Set
        End Property

        Private bPhantom As Boolean
        Public Property Phantom() As Boolean
            Get
                Return bPhantom
            End Get
            Set(ByVal Value As Boolean)
                bPhantom = Value
            End Set
        End Property

#End Region

#Region "Functional Methods"

        ' Define the CompareTo() method to permit sorting a collection of BomAssemblies based on their order
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' The type must be exactly BOMAssembly, so a derived instance or any other object
            ' compares as equal (0), and a Nothing argument throws NullReferenceException.
            ' Example: Order 3 against Order 5 returns -1, and equal orders return 0.
            If obj.GetType() Is GetType(BOMAssembly) Then
                Dim assembly2 As BOMAssembly = DirectCast(obj, BOMAssembly)
                If Me.Order > assembly2.Order Then
                    Return 1
                ElseIf Me.Order < assembly2.Order Then
                    Return -1
                End If
            End If
            Return 0
        End Function

#End Region

#Region "Script History Methods and Variables"
        Public Sub AddHistoryEntry(ByVal entry As IPkScriptHistoryEntry) Implements IPkScriptHistory.AddHistoryEntry
            ScriptHistory.Add(entry)
        End Sub

        Public Function GetMergedScriptHistory() As PkScriptHistoryList Implements IPkScriptHistory.GetMergedScriptHistory
            Return ScriptHistory
        End Function

        ''' <summary>
        ''' Each assembly starts with its own "Assembly History" list, separate from the list that
        ''' contains it.
        ''' </summary>
        Private m_oScriptHistory As PkScriptHistoryList = New PkScriptHistoryList("Assembly History")
        Public Property ScriptHistory() As PkScriptHistoryList Implements IPkScriptHistory.ScriptHistory
            Get
                Return m_oScriptHistory
            End Get
            Set(ByVal value As PkScriptHistoryList)
                m_oScriptHistory = value
            End Set
        End Property
#End Region

    End Class
#End Region

#Region "Class BOMInstructionList"
    ''' <summary>
    ''' ArrayList of BOMInstruction with typed members and its own "Instruction History"; as with
    ''' BOMAssemblyList, Item casts back with DirectCast.
    ''' </summary>
    Public Class BOMInstructionList

        Inherits ArrayList
        Implements IPkScriptHistory

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region "Functional Methods"

        Public Function Add(ByVal value As NonCS_BillOfMaterials.BOMInstruction) As Integer
            Return MyBase.Add(value)
        End Function

        ''' <summary>
        ''' Nothing or an empty list adds nothing. Items are appended in the source order, and both
        ''' lists then share the same instruction objects.
        ''' </summary>
        Public Sub AddRange(ByVal values As NonCS_BillOfMaterials.BOMInstructionList)
            If Not values Is Nothing AndAlso values.Count > 0 Then
                For Each instruction As NonCS_BillOfMaterials.BOMInstruction In values
                    MyBase.Add(instruction)
                Next
            End If
        End Sub

        Public Overloads Sub Remove(ByVal obj As NonCS_BillOfMaterials.BOMInstruction)
            MyBase.Remove(obj)
        End Sub

        Default Public Overloads Property Item(ByVal index As Integer) As NonCS_BillOfMaterials.BOMInstruction
            Get
                Return DirectCast(MyBase.Item(index), NonCS_BillOfMaterials.BOMInstruction)
            End Get
            Set(ByVal Value As NonCS_BillOfMaterials.BOMInstruction)
                MyBase.Item(index) = Value
            End Set
        End Property

        Public Function IndexOf(ByVal value As NonCS_BillOfMaterials.BOMInstruction) As Integer
            Return MyBase.IndexOf(value)
        End Function

#End Region

#Region "Script History Methods and Variables"
        Public Sub AddHistoryEntry(ByVal entry As CommonLibrary.IPkScriptHistoryEntry) Implements CommonLibrary.IPkScriptHistory.AddHistoryEntry
            ScriptHistory.Add(entry)
        End Sub

        ''' <summary>
        ''' Returns only this list's own history, without merging anything from the instructions it
        ''' holds.
        ''' </summary>
        Public Function GetMergedScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.GetMergedScriptHistory
            Return ScriptHistory
        End Function

        Private m_oScriptHistory As CommonLibrary.PkScriptHistoryList = New CommonLibrary.PkScriptHistoryList("Instruction History")
        Public Property ScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.ScriptHistory
            Get
                Return m_oScriptHistory
            End Get
            Set(ByVal value As CommonLibrary.PkScriptHistoryList)
                m_oScriptHistory = value
            End Set
        End Property


#End Region

    End Class
#End Region

#Region "Class BOMInstruction"
    Partial Public Class BOMInstruction

        Implements IComparable

#Region "Properites"

        Public Property Name() As String
            Get
                Return sName
            End Get
            Set(ByVal Value As String)
                sName = Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return sValue
            End Get
            Set(ByVal Value As String)
                sValue = Value
            End Set
        End Property

        Public Property Type() As InstructionTypes
            Get
                Return oType
            End Get
            Set(ByVal Value As InstructionTypes)
                oType = Value
            End Set
        End Property

        Public Property Order() As Integer
            Get
                Return iOrder
            End Get
            Set(ByVal value As Integer)
                iOrder = value
            End Set
        End Property

        Public Property UOM() As NonCS_BillOfMaterials.UnitOfMeasure
            Get
                Return m_UOM
            End Get
            Set(ByVal value As NonCS_BillOfMaterials.UnitOfMeasure)
                m_UOM = value
            End Set
        End Property

        Public Property Precision() As Single
            Get
                Return m_Precision
            End Get
            Set(ByVal value As Single)
                m_Precision = value
            End Set
        End Property

        Public Property PrecisionUOM() As NonCS_BillOfMaterials.UnitOfMeasure
            Get
                Return m_PrecisionUOM
            End Get
            Set(ByVal value As NonCS_BillOfMaterials.UnitOfMeasure)
                m_PrecisionUOM = value
            End Set
        End Property

        Public Property RoundingDirection() As GeneralMath.RoundDirection
            Get
                Return m_RoundingDirection
            End Get
            Set(ByVal value As GeneralMath.RoundDirection)
                m_RoundingDirection = value
            End Set
        End Property

#End Region

        ' Define the CompareTo() method to permit sorting a collection of BomInstructions based on their order
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' Same rule as BOMAssembly.CompareTo: only an exact BOMInstruction is compared by
            ' Order, anything else gives 0, and Nothing throws; e.g. Order 7 against Order 2
            ' returns 1.
            If obj.GetType() Is GetType(BOMInstruction) Then
                Dim instruction2 As BOMInstruction = DirectCast(obj, BOMInstruction)
                If Me.Order > instruction2.Order Then
                    Return 1
                ElseIf Me.Order < instruction2.Order Then
                    Return -1
                End If
            End If
            Return 0
        End Function

    End Class
#End Region

#End Region

End Class
