' Draws an entry door unit as a sequence of named render layers. DrawMeLayers reads sizes and
' options from m_AL by string key and places one opening per door, with astragal boxes between
' them. It then adds slab images, optional glass cutouts with prefit outlines, swing marks, an
' acrylic block grid, bore circles and a caption, appending each layer to the caller's ArrayList.
' Each glass outline goes through CalcCompLengths, which takes per-joint offsets from GetSettings
' and offset corners from GetConnectionLoc; that uses OffsetLine, OffsetRadius and Fillet, which
' calls GetConnectionPoint or GetLineRadiusConnection. The glass list survives between calls and
' is reused only when Glass Num Wide equals its non-zero count.
Option Strict Off
Imports System.Drawing
Imports DorroTo
Imports DorroTo.RenderControl.Primes

''' <summary>
''' EntryDoor keeps no fields of its own; DrawMeLayers reads m_AL and reads, reuses or replaces
''' glass. Option Strict Off lets m_AL items be used late-bound and lets values convert implicitly,
''' for example the Is Commodity value into a Boolean, and Single results into Integer variables
''' such as pitchwidth, where they are rounded.
''' </summary>
Public Class EntryDoor
    Inherits Parametric

    'We query for specific keys in the AL, and if they exist we set the information, then blank variables are filled with defaults or calculated out.
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        ' All drawing goes into oALLayers in the order the layers are added, and the caller's list
        ' only grows. SaveClass is created here and nothing adds to it, so the returned list is
        ' always empty. Y grows toward the head: the sill edge is at StartY and the head edge at
        ' StartY + FrameHeight.
        Dim SaveClass As New ArrayList

        ' StartX, StartY, Frame Width and Frame Height are read without the Is Nothing test used
        ' for optional keys, so they are treated as required. Later comments trace one layout:
        ' StartX 0, StartY 0, Frame Width 72, Frame Height 80, side 2, head 2, sill 1, astragal 2,
        ' Double door.
        Dim StartX As Single = Me.m_AL("StartX").f
        Dim StartY As Single = Me.m_AL("StartY").f

        Dim FrameWidth As Single = m_AL("Frame Width").f
        Dim FrameHeight As Single = m_AL("Frame Height").f
        Dim FrameSides As Single
        Dim FrameTop As Single
        Dim FrameBottom As Single
        Dim CommonSides As Single
        Dim AstragalThickness As Single
        ' counter indexes the stored glass list when its Glass objects are reused. It moves on by
        ' one for each reused panel and is not touched when panels are created fresh.
        Dim counter As Integer = 0
        Dim sAddLine As String = ""
        ' AddDepth is passed as the caption's text size to AddTextWithFontStyle at the end of the
        ' method; nothing else reads it.
        Dim AddDepth As Integer = 100
        ' The caption is drawn only when this text is non-empty and both frame sizes are positive.
        If Not Me.m_AL("ADDDISPLAYTEXT") Is Nothing Then
            sAddLine = m_AL("ADDDISPLAYTEXT").sB
        End If
        Dim bIsCommodity As Boolean
        ' The value converts implicitly to Boolean, and a value that cannot convert throws
        ' InvalidCastException. When the key is absent the door is not treated as a commodity, and
        ' the glass section then runs only if Glass Image Name is present.
        If Not Me.m_AL("Is Commodity") Is Nothing Then
            bIsCommodity = Me.m_AL("Is Commodity").sB
        End If
        ' Glass Num Wide is the number of glass cutouts across the unit. CInt rounds half to even,
        ' so 2.5 becomes 2. The same key is read again later into NumofAstragals.
        Dim WideGlass As Integer = 0
        If Not Me.m_AL("Glass Num Wide") Is Nothing Then
            WideGlass = CInt(Me.m_AL("Glass Num Wide").f)
        End If
        Dim Flagrecreate As Boolean
        ' Stored Glass objects are reused only when the requested count equals glass.Count and is
        ' not zero; otherwise glass is replaced by an empty list and refilled below. Example: 2
        ' requested with 2 stored reuses them in order, while 2 requested with 3 stored, or 0 with
        ' 0, rebuilds.
        If WideGlass = glass.Count Then
            If glass.Count = 0 Then
                Flagrecreate = True
                glass = New GlassList
            Else
                Flagrecreate = False
            End If

        Else
            Flagrecreate = True
            glass = New GlassList
        End If
        ' Door Type is read without a Nothing test. Single, Sidelite, Sidelight and Transom give
        ' one opening; Double, Triple and Quad give two, three and four. Any other text, including
        ' Garden, which the glass layout tests later, leaves DoorCount at 0. The door loops below
        ' then do not run, so no openings, astragals, slab images, swing marks or bores are drawn.
        Dim DoorTyp As String = Me.m_AL("Door Type").sB
        Dim DoorCount As Integer
        If DoorTyp = "Single" Or DoorTyp = "Sidelite" Or DoorTyp = "Sidelight" Or DoorTyp = "Transom" Then
            DoorCount = 1
        End If
        If DoorTyp = "Double" Then
            DoorCount = 2
        End If
        If DoorTyp = "Triple" Then
            DoorCount = 3
        End If
        If DoorTyp = "Quad" Then
            DoorCount = 4
        End If
        ' insert is sized 0 to DoorCount, and doors use slots 1 to DoorCount; slot 0 is never
        ' filled. The loops below are bounded either by DoorCount or by UBound(insert), which are
        ' the same number.
        Dim insert() As InsertCordinates
        ReDim insert(DoorCount)
        ' InsertCordinates is a Structure, so every slot already holds a zeroed value after ReDim;
        ' this assignment only resets the last slot to that same zeroed state.
        insert(DoorCount) = New InsertCordinates
        ' Both flags are fixed at True, so all four outer edges are drawn and only the
        ' two-FrameSides branches of the inside-frame arithmetic run. The CommonSides paths are
        ' reached only if these flags change.
        Dim frontframe As Boolean = True
        Dim backframe As Boolean = True
        ' These four thicknesses are read without a Nothing test. CommonSides enters only the
        ' branches that the two frame flags currently rule out.
        FrameSides = m_AL("Frame Side Thickness").f
        FrameTop = m_AL("Frame Head Thickness").f
        FrameBottom = m_AL("Frame Sill Thickness").f
        CommonSides = m_AL("Common Side Thickness").f
        ' AstragalThickness stays 0 when its key is absent. Adjacent door openings then share an
        ' edge, and the astragal boxes have zero width.
        If Not m_AL("Astragal Thickness") Is Nothing Then
            AstragalThickness = m_AL("Astragal Thickness").f
        End If

        ' X serves several loops below, some 1-based over doors and some 0-based over cutouts, and
        ' each loop sets it afresh. The oval code counts with x1, so it does not disturb the
        ' cutout loop it runs inside.
        Dim X As Integer
        Dim Row As Single
        Dim Lefto As Single
        Dim offset As Single
        Dim cutoutGlass As Boolean
        Dim BoreDistance As Single
        Dim BoreHeight As Single
        Dim PanelWidth As Single
        Dim PanelHeight As Single
        Dim StileWidth As Single
        Dim ColorStr As String
        ' NumofAstragals holds the number of glass cutouts across (Glass Num Wide), not a count of
        ' astragals; the paired layout doubles it.
        Dim NumofAstragals As Integer
        Dim MasterImagefilename As String
        Dim MasterImagefilenamecc As String
        ' pts is re-created by ReDim for every cutout, so each cutoutstiles element keeps its own
        ' segment array even though the variable is shared.
        Dim pts() As CompSegment
        Dim InHeightNum As Integer
        Dim InWidtNum As Integer

        'First Draw Outside Frame
        Dim OutFrameLayer As RenderControl.Primes.LayerContainer
        ' The outer frame is four white lines. The layer is added after each line, and
        ' ArrayList.Add keeps duplicates, so the same layer object appears in oALLayers up to four
        ' times.
        OutFrameLayer = New RenderControl.Primes.LayerContainer("Outside Of Frame")

        If frontframe Then
            OutFrameLayer.AddPrime(New RenderControl.Primes.DrawLine(StartX, StartY, StartX, StartY + FrameHeight, 0, Color.White, 5))
            oALLayers.Add(OutFrameLayer)
        End If

        OutFrameLayer.AddPrime(New RenderControl.Primes.DrawLine(StartX, StartY + FrameHeight, StartX + FrameWidth, StartY + FrameHeight, 0, Color.White, 5))
        oALLayers.Add(OutFrameLayer)

        If backframe Then
            OutFrameLayer.AddPrime(New RenderControl.Primes.DrawLine(StartX + FrameWidth, StartY + FrameHeight, StartX + FrameWidth, StartY, 0, Color.White, 5))
            oALLayers.Add(OutFrameLayer)
        End If

        OutFrameLayer.AddPrime(New RenderControl.Primes.DrawLine(StartX + FrameWidth, StartY, StartX, StartY, 0, Color.White, 5))
        oALLayers.Add(OutFrameLayer)

        'Inside Frame
        Dim InLayer As RenderControl.Primes.LayerContainer
        InLayer = New RenderControl.Primes.LayerContainer("Inside Of Frame")
        Dim outlength As Single
        Dim outheight As Single
        Dim instartx As Single, instarty As Single
        Dim outstartx As Single, outstarty As Single

        ' outlength is the clear width between the inside faces of the jambs: 72 - 2 * 2 = 68 in
        ' the traced layout. With one side a common side it would be FrameWidth - FrameSides -
        ' CommonSides.
        If frontframe And backframe Then
            outlength = FrameWidth - (2 * FrameSides)
        ElseIf frontframe Or backframe Then
            outlength = FrameWidth - FrameSides - CommonSides
        Else
            outlength = FrameWidth - (2 * CommonSides)
        End If

        ' This is the clear height between sill and head: 80 - 1 - 2 = 77, running from y 1 to y
        ' 78.
        outheight = FrameHeight - FrameBottom - FrameTop
        instartx = StartX + CommonSides
        If frontframe Then
            instartx = StartX + FrameSides
        End If
        instarty = StartY + FrameBottom
        ' The left inside line sits at x 2 and runs from y 1 to y 78.
        InLayer.AddPrime(New RenderControl.Primes.DrawLine(instartx, instarty, instartx, instarty + outheight, 0, Color.White, 5))
        oALLayers.Add(InLayer)
        If Not frontframe Then
            instartx = StartX
        End If
        outstartx = StartX + FrameWidth
        If backframe Then
            ' The inside face of the right jamb is at 72 - 2 = 70, so the head line below runs
            ' from x 2 to x 70 at y 78, and the sill line uses the same span at y 1.
            outstartx = StartX + FrameWidth - FrameSides
        End If
        outstarty = StartY + FrameHeight - FrameTop
        InLayer.AddPrime(New RenderControl.Primes.DrawLine(instartx, outstarty, outstartx, outstarty, 0, Color.White, 5))
        oALLayers.Add(InLayer)
        outstarty = StartY + FrameBottom
        InLayer.AddPrime(New RenderControl.Primes.DrawLine(instartx, outstarty, outstartx, outstarty, 0, Color.White, 5))
        oALLayers.Add(InLayer)
        instartx = StartX + CommonSides
        If frontframe Then
            instartx = StartX + FrameSides
        End If
        instarty = StartY + FrameBottom
        ' The right inside line is at x 2 + 68 = 70. InLayer is added to oALLayers again after the
        ' astragal boxes, so these lines and the boxes render from the same layer object.
        InLayer.AddPrime(New RenderControl.Primes.DrawLine(instartx + outlength, instarty, instartx + outlength, instarty + outheight, 0, Color.White, 5))

        'Draw Glass Regions'
        For ADoor As Integer = 1 To DoorCount
            If DoorTyp = "Double" Then
                ' For a Double door each opening is (72 - 4 - 2) / 2 = 33 wide. Triple and Quad
                ' subtract two or three astragals and divide by 3 or 4, so the openings plus the
                ' astragals always fill the clear width.
                outlength = (FrameWidth - 2 * FrameSides - AstragalThickness) / 2
            End If
            If DoorTyp = "Triple" Then
                outlength = (FrameWidth - 2 * FrameSides - (2 * AstragalThickness)) / 3
            End If
            If DoorTyp = "Quad" Then
                outlength = (FrameWidth - 2 * FrameSides - (3 * AstragalThickness)) / 4
            End If
            ' Single and Sidelite keep the full clear width computed above. Sidelight and Transom
            ' are not listed, but nothing here changes outlength for them either, so they keep it
            ' too.
            If DoorTyp = "Single" Or DoorTyp = "Sidelite" Then
                outlength = outlength
            End If

            ' Door n starts after n - 1 openings and n - 1 astragals. Door 1 starts at x 2 and
            ' door 2 at 0 + 33 + 2 + 2 = 37, so the openings run from 2 to 35 and from 37 to 70.
            If ADoor = 1 Then
                instartx = StartX + FrameSides
            End If
            If ADoor = 2 Then
                instartx = StartX + outlength + FrameSides + AstragalThickness
            End If
            If ADoor = 3 Then
                instartx = StartX + (outlength * 2) + FrameSides + (AstragalThickness * 2)
            End If
            If ADoor = 4 Then
                instartx = StartX + (outlength * 3) + FrameSides + (AstragalThickness * 3)
            End If

            ' All doors share the same bottom and top, y 1 and 78 in the trace. Width and Height
            ' are stored so later steps need not recompute them.
            insert(ADoor).StartX = instartx
            insert(ADoor).EndX = instartx + outlength
            insert(ADoor).StartY = StartY + FrameBottom
            insert(ADoor).EndY = StartY + FrameHeight - FrameTop
            insert(ADoor).Width = insert(ADoor).EndX - insert(ADoor).StartX
            insert(ADoor).Height = insert(ADoor).EndY - insert(ADoor).StartY
            ' Each door reads its own key, Operation 1, Operation 2 and so on; only the values
            ' Left and Right draw anything later.
            If Not IsNothing(m_AL("Operation " & ADoor)) Then
                insert(ADoor).Operation = m_AL("Operation " & ADoor).sB
            End If
            ' After this loop instartx is 0 and outlength holds one door's width. The paired glass
            ' layout reads outlength as that width.
            instartx = 0
        Next
        ' This second pass draws one astragal box between each pair of neighbouring doors,
        ' DoorCount - 1 boxes in all; in the trace the box spans x 35 to 37 over the full opening
        ' height.
        For ADoor As Integer = 1 To DoorCount
            If ADoor < DoorCount Then
                'Draw AstraGal'
                Dim DrBox As New RenderControl.Primes.DrawRegion
                DrBox.AddLine(insert(ADoor).EndX, insert(ADoor).StartY, insert(ADoor).EndX, insert(ADoor).EndY)
                DrBox.AddLine(insert(ADoor).EndX, insert(ADoor).EndY, insert(ADoor).EndX + AstragalThickness, insert(ADoor).EndY)
                DrBox.AddLine(insert(ADoor).EndX + AstragalThickness, insert(ADoor).EndY, insert(ADoor).EndX + AstragalThickness, insert(ADoor).StartY)
                DrBox.AddLine(insert(ADoor).EndX + AstragalThickness, insert(ADoor).StartY, insert(ADoor).EndX, insert(ADoor).StartY)
                InLayer.AddPrime(DrBox)
            End If
        Next
        oALLayers.Add(InLayer)
        Dim BasePatternImageLayer As RenderControl.Primes.LayerContainer
        BasePatternImageLayer = New RenderControl.Primes.LayerContainer("Pattern Images")

        ' BaseImage keeps the chosen file name unchanged, so each door below can start again from
        ' it before any mirroring.
        Dim BaseImage As String = ""
        If Not Me.m_AL("Slab Image") Is Nothing Then
            If Not Me.m_AL("Slab Image 1") Is Nothing Then
                ' The Slab Image pair is used only when Slab Image 1 is present and names an
                ' existing file. The existence test is on Slab Image 1, but the main name drawn is
                ' Slab Image. Every other case falls back to Pattern Image Name and Pattern Image
                ' Name 1, which are read without a Nothing test.
                If System.IO.File.Exists(m_AL("Slab Image 1").sB) Then
                    MasterImagefilename = m_AL("Slab Image").sB
                    MasterImagefilenamecc = m_AL("Slab Image 1").sB
                    BaseImage = MasterImagefilename
                Else
                    MasterImagefilename = m_AL("Pattern Image Name").sB
                    MasterImagefilenamecc = m_AL("Pattern Image Name 1").sB
                    BaseImage = MasterImagefilename
                End If
            Else
                MasterImagefilename = m_AL("Pattern Image Name").sB
                MasterImagefilenamecc = m_AL("Pattern Image Name 1").sB
                BaseImage = MasterImagefilename
            End If
        Else
            MasterImagefilename = m_AL("Pattern Image Name").sB
            BaseImage = MasterImagefilename
            MasterImagefilenamecc = m_AL("Pattern Image Name 1").sB
        End If
        ' HingeOrientation stays empty when absent, and then a single door is never mirrored.
        Dim thisOrientation As String = ""
        If Not m_AL("HingeOrientation") Is Nothing Then
            thisOrientation = m_AL("HingeOrientation").sB
        End If
        Dim FlipImage As Integer

        ' FlipImage starts at DoorCount + 1 and drops by one per door, so door X sees DoorCount +
        ' 2 - X. Double gives 3 then 2 and mirrors door 1 only; Triple gives 4, 3, 2 and mirrors
        ' the middle door; Quad gives 5, 4, 3, 2 and mirrors doors 1 and 3.
        FlipImage = DoorCount + 1
        For X = 1 To UBound(insert)
            Dim br As New RenderControl.Primes.DrawRegion

            ' When the Pattern Image Name key is absent, no door gets an image region, though the
            ' empty layer is still added below.
            If Not IsNothing(m_AL("Pattern Image Name")) Then
                br.AddLine(insert(X).StartX, insert(X).StartY, insert(X).StartX, insert(X).EndY)
                br.AddLine(insert(X).StartX, insert(X).EndY, insert(X).EndX, insert(X).EndY)
                br.AddLine(insert(X).EndX, insert(X).EndY, insert(X).EndX, insert(X).StartY)
                br.AddLine(insert(X).EndX, insert(X).StartY, insert(X).StartX, insert(X).StartY)
                ' Only file names containing FiberSlab\MasterGrain, compared after upper-casing
                ' both sides, are candidates for mirroring; all other names are drawn as chosen.
                ' Resetting to BaseImage stops one door's replacements from carrying into the next
                ' door.
                If MasterImagefilename.ToUpper.Contains("FiberSlab\MasterGrain".ToUpper) Then
                    MasterImagefilename = BaseImage
                    If FlipImage Mod 2 = 1 And DoorCount > 1 Then
                        ' Each Replace prefixes one listed code with R, producing a different file
                        ' name. String.Replace is case-sensitive and changes every occurrence in
                        ' the path.
                        MasterImagefilename = MasterImagefilename.Replace("C501", "RC501")
                        MasterImagefilename = MasterImagefilename.Replace("C536", "RC536")
                        MasterImagefilename = MasterImagefilename.Replace("C538", "RC538")
                        MasterImagefilename = MasterImagefilename.Replace("C539", "RC539")

                        MasterImagefilename = MasterImagefilename.Replace("C601", "RC601")
                        MasterImagefilename = MasterImagefilename.Replace("C602", "RC602")
                        MasterImagefilename = MasterImagefilename.Replace("C603", "RC603")
                        MasterImagefilename = MasterImagefilename.Replace("C605", "RC605")
                        MasterImagefilename = MasterImagefilename.Replace("C608", "RC608")
                        MasterImagefilename = MasterImagefilename.Replace("C609", "RC609")
                        MasterImagefilename = MasterImagefilename.Replace("C610", "RC610")
                        MasterImagefilename = MasterImagefilename.Replace("C612", "RC612")
                    ElseIf DoorCount = 1 AndAlso thisOrientation = "L" Then
                        MasterImagefilename = MasterImagefilename.Replace("C501", "RC501")
                        MasterImagefilename = MasterImagefilename.Replace("C536", "RC536")
                        MasterImagefilename = MasterImagefilename.Replace("C538", "RC538")
                        MasterImagefilename = MasterImagefilename.Replace("C539", "RC539")

                        MasterImagefilename = MasterImagefilename.Replace("C601", "RC601")
                        MasterImagefilename = MasterImagefilename.Replace("C602", "RC602")
                        MasterImagefilename = MasterImagefilename.Replace("C603", "RC603")
                        MasterImagefilename = MasterImagefilename.Replace("C605", "RC605")
                        MasterImagefilename = MasterImagefilename.Replace("C608", "RC608")
                        MasterImagefilename = MasterImagefilename.Replace("C609", "RC609")
                        MasterImagefilename = MasterImagefilename.Replace("C610", "RC610")
                        MasterImagefilename = MasterImagefilename.Replace("C612", "RC612")
                    End If
                End If
                ' FlipImage counts down for every door that reaches this point, whether or not its
                ' name was a mirroring candidate, so the parity stays tied to the door's position.
                FlipImage = FlipImage - 1
                ' The second name is drawn only when it is exactly the two-backslash string. Any
                ' other value, including a real path, leaves the main, possibly mirrored, name in
                ' use.
                If MasterImagefilenamecc <> "\\" Then
                    br.SetImage(MasterImagefilename)
                Else
                    br.SetImage(MasterImagefilenamecc)
                End If
                BasePatternImageLayer.AddPrime(br)
            End If
        Next
        oALLayers.Add(BasePatternImageLayer)


        ' GlassHere means Glass Image Name is present. It decides the fill of each cutout outline
        ' and whether daylight-opening layers are added.
        Dim GlassHere As Boolean = False
        If Not m_AL("Glass Image Name") Is Nothing Then
            GlassHere = True
        End If

        ' Glass cutouts are laid out for commodity doors, or whenever a glass image is named.
        ' Otherwise the method goes straight on to inserts, swing marks, blocks and bores.
        If bIsCommodity Or GlassHere = True Then
            cutoutGlass = False
            ' A Glass Count of 2 selects the paired layout, two cutouts per door on either side of
            ' its centre; any other count lays the cutouts out in one row across the unit.
            Dim numrow As Integer = 1
            Dim SlabStyle As String = ""
            Dim GlassAlignment As String = ""
            Dim cutoutstiles() As StileRail
            ' cutoutstiles starts with one element and is grown by NumofAstragals - 1, giving
            ' exactly one element per cutout. With NumofAstragals 0 the ReDim Preserve to -1
            ' leaves it empty, and no glass is drawn.
            ReDim cutoutstiles(0)

            If Not Me.m_AL("Glass Num Wide") Is Nothing Then
                NumofAstragals = CInt(Me.m_AL("Glass Num Wide").f)
            End If
            ' PanelWidth and PanelHeight are the size of one glass cutout; they stay 0 when their
            ' keys are absent.
            If Not m_AL("Panel Width") Is Nothing Then
                PanelWidth = CSng(m_AL("Panel Width").f)
            End If
            If Not m_AL("Panel Height") Is Nothing Then
                PanelHeight = CSng(m_AL("Panel Height").f)
            End If

            If Not m_AL("DirectSet") Is Nothing Then
                If m_AL("DirectSet").sB = "Y" Then
                    cutoutGlass = True
                End If
            End If
            If Not m_AL("Stile Width") Is Nothing Then
                StileWidth = CSng(m_AL("Stile Width").f)
            End If
            ' ColorStr carries the Glass Shape text. The shape Select below upper-cases it, so
            ' case does not matter there, but the GlassShape assignment later compares the exact
            ' text.
            If Not m_AL("Glass Shape") Is Nothing Then
                ColorStr = m_AL("Glass Shape").sB
            End If
            ' Val reads the leading number of the text, so "2" and "2 Lite" both give 2 and
            ' non-numeric text gives 0.
            If Not m_AL("Glass Count") Is Nothing Then
                numrow = CInt(Val(m_AL("Glass Count").sB))
            End If
            If Not m_AL("Slab Style") Is Nothing Then
                SlabStyle = m_AL("Slab Style").sB
            End If

            If Not m_AL("Glass Alignment") Is Nothing Then
                GlassAlignment = m_AL("Glass Alignment").sB
            End If
            ' GlassRadius turns False only when Glass Image Name 1 is present and does not contain
            ' notfound, the shape is not Rectangle, and that file exists. False sends every cutout
            ' to the plain rectangle outline, so a shaped cutout keeps its arc or oval only while
            ' no such image file is found.
            Dim GlassRadius As Boolean = True
            If Not m_AL("Glass Image Name 1") Is Nothing AndAlso Not m_AL("Glass Image Name 1").sB.ToString.Contains("notfound") Then
                If Not ColorStr = "Rectangle" Then

                    If System.IO.File.Exists(m_AL("Glass Image Name 1").sB) Then
                        GlassRadius = False
                    End If
                End If
            End If

            ' Row is the top edge, the largest Y, of the cutouts; every cutout spans Row -
            ' PanelHeight to Row. The alignment block below always overwrites this first value.
            Row = (FrameHeight - 5.8125)
            ' In the row layout the x formulas divide by NumofAstragals, so starting from StartX *
            ' NumofAstragals makes that division give back StartX. The paired layout uses StartX
            ' directly.
            If numrow = 2 Then
                instartx = StartX
            Else
                instartx = StartX * NumofAstragals
            End If
            Dim pitchwidth As Integer = 0
            Dim Checknumrow As Single = 0
            ' Row is computed from FrameHeight alone, without StartY. With FrameHeight 80,
            ' FrameTop 2, FrameBottom 1 and PanelHeight 20, Top or any unknown alignment gives
            ' 74.1875. Center gives 80 - (80 - 23) / 2 + 2 = 53.5, and Bottom gives 1 + 20 +
            ' 5.8125 = 26.8125.
            If GlassAlignment = "Top" Then
                Row = (FrameHeight - 5.8125F)
            ElseIf GlassAlignment = "Center" Then
                Row = FrameHeight - (FrameHeight - (FrameTop + FrameBottom + PanelHeight)) / 2 + FrameTop
            ElseIf GlassAlignment = "Bottom" Then
                Row = FrameHeight - (FrameHeight - (FrameBottom + PanelHeight + 5.8125F))
            Else
                Row = (FrameHeight - 5.8125F)
            End If
            Dim CutoutNumber As Integer
            Dim RadiusOff As Single
            Dim thirtysix As Single
            ' In the paired layout each door gets two cutouts, one on each side of its centre
            ' line, so the cutout count becomes twice Glass Num Wide.
            If numrow = 2 Then
                NumofAstragals = (NumofAstragals * 2)


                ReDim Preserve cutoutstiles(UBound(cutoutstiles) + NumofAstragals - 1)

                For X = 0 To NumofAstragals - 1
                    ' RadiusOff starts at door 1's centre: instartx (StartX here), plus half a
                    ' door width, plus FrameSides. That is 0 + 16.5 + 2 = 18.5 in the trace, which
                    ' matches the centre of insert(1).
                    RadiusOff = (outlength / 2)
                    RadiusOff = instartx + RadiusOff + (FrameSides)
                    thirtysix = 0
                    offset = 0.0
                    ' thirtysix is half the gap between the two cutouts of a pair. It is 1.5 for
                    ' "6-Panel Narrow " (the trailing space is part of the text to match), 0 for
                    ' 9-Panel and 8-Panel Parliament, and 2.375 for any other style. The 9-Panel
                    ' and Parliament styles also lower Row at X = 0, by 8 and by 8.8125. Row is
                    ' not restored, so every cutout shares the lowered top.
                    Select Case SlabStyle
                        Case "9-Panel"
                            If X = 0 Then Row = Row - 8
                        Case "6-Panel Narrow "
                            thirtysix = 1.5
                        Case "8-Panel Parliament"
                            If X = 0 Then Row = (Row - (8 + 13 / 16))
                        Case Else
                            thirtysix = 2.375
                    End Select
                    ' Even X is the left cutout of a pair and odd X the right one. CutoutNumber =
                    ' X / 2 picks the door, shifting the centre by whole door widths plus
                    ' astragals.
                    If (X Mod 2) = 0 Then
                        CutoutNumber = X / 2
                        If CutoutNumber > 0 Then
                            RadiusOff = RadiusOff + (CutoutNumber * (outlength + AstragalThickness))

                        End If

                        ' Trace with PanelWidth 10 and thirtysix 2.375: X = 0 spans 6.125 to
                        ' 16.125. X = 2 uses the centre 18.5 + 35 = 53.5, which is door 2's
                        ' centre, and spans 41.125 to 51.125.
                        cutoutstiles(X).StartX = RadiusOff - (PanelWidth + thirtysix)
                        cutoutstiles(X).EndX = RadiusOff - (thirtysix)
                        cutoutstiles(X).StartY = Row - (PanelHeight)
                        cutoutstiles(X).EndY = Row
                    Else
                        ' CutoutNumber still holds the value from the even X just before, which
                        ' equals (X - 1) / 2, so both cutouts of a pair share the same door shift;
                        ' the recomputation after it gives the same number. In the trace X = 1
                        ' spans 20.875 to 30.875.
                        If CutoutNumber > 0 Then
                            RadiusOff = RadiusOff + (CutoutNumber * (outlength + AstragalThickness))
                        End If
                        CutoutNumber = (X - (X Mod 2)) / 2


                        cutoutstiles(X).StartX = RadiusOff + thirtysix
                        cutoutstiles(X).EndX = RadiusOff + PanelWidth + thirtysix
                        cutoutstiles(X).StartY = Row - (PanelHeight)
                        cutoutstiles(X).EndY = Row
                    End If
                    ' Shaped outlines are built only for non-rectangle shapes while GlassRadius is
                    ' True; every other case gets the four-line rectangle.
                    If ColorStr <> "Rectangle" And GlassRadius Then
                        Select Case ColorStr.ToUpper
                            Case "Half Round".ToUpper
                                ReDim pts(1)
                                ' Half Round is a semicircle of radius PanelWidth / 2, centred on
                                ' the cutout's middle x and PanelWidth / 2 below its top edge,
                                ' closed by the bottom line.
                                pts(0).Seg = New RadiusSegment(PanelWidth / 2, cutoutstiles(X).StartX + ((cutoutstiles(X).EndX - cutoutstiles(X).StartX) / 2), cutoutstiles(X).EndY - (PanelWidth / 2), Math.PI, 0)
                                pts(1).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).StartY)

                            Case "Camber Top".ToUpper
                                Dim CamberGlassHeight As Single
                                Dim CamberGlassRadius As Single
                                ' A circle of radius PanelWidth / √2 has a chord of length
                                ' PanelWidth subtending a right angle, and its arc rises
                                ' PanelWidth / √2 - PanelWidth / 2 above that chord. For
                                ' PanelWidth 10 the two values are 7.071 and 2.071: the arc's
                                ' centre sits 7.071 below the top edge, and the right-hand line
                                ' starts 2.071 below it.
                                CamberGlassHeight = Math.Sqrt(((PanelWidth * PanelWidth) / 2))
                                CamberGlassRadius = CamberGlassHeight - (PanelWidth / 2)
                                ReDim pts(3)
                                pts(0).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).StartY + CamberGlassRadius, cutoutstiles(X).StartX, cutoutstiles(X).EndY)
                                pts(1).Seg = New RadiusSegment(CamberGlassHeight, cutoutstiles(X).StartX + (((cutoutstiles(X).EndX - cutoutstiles(X).StartX) / 2)), cutoutstiles(X).EndY - CamberGlassHeight, 45, 135)
                                pts(2).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).EndY - CamberGlassRadius, cutoutstiles(X).EndX, cutoutstiles(X).StartY)
                                pts(3).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).StartY)
                            Case "Round Top".ToUpper
                                Dim RoundGlassHeight As Single = PanelWidth / 2
                                ReDim pts(3)
                                pts(0).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).StartY + RoundGlassHeight, cutoutstiles(X).StartX, cutoutstiles(X).EndY)
                                pts(1).Seg = New RadiusSegment(RoundGlassHeight, cutoutstiles(X).StartX + (((cutoutstiles(X).EndX - cutoutstiles(X).StartX) / 2)), cutoutstiles(X).EndY - RoundGlassHeight, 180, 360)
                                pts(2).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).EndY - RoundGlassHeight, cutoutstiles(X).EndX, cutoutstiles(X).StartY)
                                pts(3).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).StartY)

                            Case "Scroll Top".ToUpper
                                Dim ScrollGlassHeight As Single
                                ' The scroll arc has a fixed radius of 10.875 whatever the panel
                                ' width. ScrollGlassHeight = 10.875 - 10.875 / √2, about 3.185,
                                ' sets how far below the top the shoulders run. Remaintempterm is
                                ' each shoulder's length, (20 - 10.875) / 2 = 4.5625 for
                                ' PanelWidth 20.
                                Dim ScrollGlassRadius As Single = 10.875
                                Dim Remaintempterm As Single
                                Remaintempterm = (PanelWidth - ScrollGlassRadius) / 2
                                ScrollGlassHeight = 0
                                ScrollGlassHeight = ScrollGlassRadius - Math.Sqrt(((ScrollGlassRadius * ScrollGlassRadius) / 2))

                                ReDim pts(5)
                                pts(0).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).EndY)
                                pts(1).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).EndY - ScrollGlassHeight, cutoutstiles(X).StartX + Remaintempterm, cutoutstiles(X).EndY - ScrollGlassHeight)
                                pts(2).Seg = New RadiusSegment(ScrollGlassRadius, cutoutstiles(X).StartX + (((cutoutstiles(X).EndX - cutoutstiles(X).StartX) / 2)), cutoutstiles(X).EndY - ScrollGlassRadius, 45, 135)
                                pts(3).Seg = New LineSegment(cutoutstiles(X).EndX - Remaintempterm, cutoutstiles(X).EndY - ScrollGlassHeight, cutoutstiles(X).EndX, cutoutstiles(X).EndY - ScrollGlassHeight)
                                pts(4).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).EndY, cutoutstiles(X).EndX, cutoutstiles(X).StartY)
                                pts(5).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).StartY)

                            Case "Full Oval".ToUpper
                                ' CircleOK is fixed at True, so the oval is always the sampled
                                ' polygon built here and the single full-circle arc in the Else
                                ' branch is not reached.
                                Dim CircleOK As Boolean = True
                                If CircleOK Then
                                    Dim ocs As Collection
                                    Dim hptgrid As Collection
                                    Dim pt0 As Point
                                    Dim pt1 As Point
                                    Dim pt2 As Point
                                    Dim pt3 As Point
                                    Dim x1 As Integer
                                    Dim y As Single
                                    Dim lmax As Single
                                    Dim lM As Integer
                                    Dim ConstantCounter As Integer

                                    ocs = New Collection
                                    hptgrid = New Collection
                                    ' The oval is approximated by points on the ellipse with
                                    ' semi-axes PanelWidth / 2 and PanelHeight / 2, sampled at odd
                                    ' whole x from 1 up to the floor of the half-width. PanelWidth
                                    ' must be at least 2 for any point to be sampled.
                                    Lefto = PanelWidth / 2
                                    lmax = PanelHeight / 2


                                    lM = Math.Floor(Lefto)
                                    For x1 = 1 To lM Step 2
                                        y = 0.0
                                        ' y = b * sqrt(1 - (x / a)^2). With PanelWidth 10 and
                                        ' PanelHeight 20 (a 5, b 10) the samples are x 1, 3 and 5,
                                        ' with y 9.80, 8.00 and 0. An even floored half-width
                                        ' stops one short of the end; a of 6 samples only 1, 3 and
                                        ' 5.
                                        y = Math.Sqrt(1 - x1 / Lefto * (x1 / Lefto)) * lmax
                                        ocs.Add(New Point(x1, y), Nothing, Nothing, Nothing)
                                    Next
                                    ' The four loops mirror the quarter into every quadrant, in an
                                    ' order that walks the ellipse once clockwise (with Y upward),
                                    ' starting near the top just right of centre. Three samples
                                    ' give 12 points.
                                    For x1 = 1 To ocs.Count Step 1
                                        pt1 = ocs.Item(x1)
                                        hptgrid.Add(New Point(pt1.X, pt1.Y), Nothing, Nothing, Nothing)
                                    Next
                                    For x1 = ocs.Count To 1 Step -1
                                        pt2 = ocs.Item(x1)
                                        hptgrid.Add(New Point(pt2.X, -pt2.Y), Nothing, Nothing, Nothing)
                                    Next

                                    For x1 = 1 To ocs.Count Step 1
                                        pt3 = ocs.Item(x1)

                                        hptgrid.Add(New Point(-pt3.X, -pt3.Y), Nothing, Nothing, Nothing)
                                    Next
                                    For x1 = ocs.Count To 1 Step -1
                                        pt0 = ocs.Item(x1)
                                        hptgrid.Add(New Point(-pt0.X, pt0.Y), Nothing, Nothing, Nothing)
                                    Next
                                    ' There is one line segment per point. Segment k joins point k
                                    ' to point k + 1 (Collection is 1-based), and the segment
                                    ' after the loop closes the last point back to the first, so
                                    ' pts holds hptgrid.Count segments.
                                    ReDim pts(hptgrid.Count - 1)
                                    ConstantCounter = 0
                                    For x1 = 1 To hptgrid.Count - 1 Step 1
                                        pts(ConstantCounter).Seg = New LineSegment(cutoutstiles(X).StartX + Lefto + (CType(hptgrid(x1), Point).X), cutoutstiles(X).StartY + lmax + (CType(hptgrid(x1), Point).Y), cutoutstiles(X).StartX + Lefto + (CType(hptgrid(x1 + 1), Point).X), cutoutstiles(X).StartY + lmax + (CType(hptgrid(x1 + 1), Point).Y))
                                        ConstantCounter = ConstantCounter + 1
                                    Next
                                    pts(ConstantCounter).Seg = New LineSegment(cutoutstiles(X).StartX + Lefto + (CType(hptgrid(hptgrid.Count), Point).X), cutoutstiles(X).StartY + lmax + (CType(hptgrid(hptgrid.Count), Point).Y), cutoutstiles(X).StartX + Lefto + (CType(hptgrid(1), Point).X), cutoutstiles(X).StartY + lmax + (CType(hptgrid(1), Point).Y))
                                Else
                                    ReDim pts(0)
                                    pts(0).Seg = New RadiusSegment(PanelWidth / 2, cutoutstiles(X).StartX + ((cutoutstiles(X).EndX - cutoutstiles(X).StartX) / 2), cutoutstiles(X).EndY - PanelWidth / 2, 0, 360)
                                End If
                            Case Else
                                'rectangle Section
                                ReDim pts(3)
                                pts(0).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).EndY)
                                pts(1).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).EndY, cutoutstiles(X).EndX, cutoutstiles(X).EndY)
                                pts(2).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).EndY, cutoutstiles(X).EndX, cutoutstiles(X).StartY)
                                pts(3).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).StartY)
                        End Select
                    Else
                        'rectangle Section
                        ReDim pts(3)
                        ' The rectangle runs up the left side, across the top, down the right side
                        ' and back along the bottom, which is clockwise with Y upward. OffsetLine
                        ' moves a line to the right of its direction for a positive distance, so
                        ' this order makes the prefit offsets below shrink the outline inward.
                        pts(0).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).EndY)
                        pts(1).Seg = New LineSegment(cutoutstiles(X).StartX, cutoutstiles(X).EndY, cutoutstiles(X).EndX, cutoutstiles(X).EndY)
                        pts(2).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).EndY, cutoutstiles(X).EndX, cutoutstiles(X).StartY)
                        pts(3).Seg = New LineSegment(cutoutstiles(X).EndX, cutoutstiles(X).StartY, cutoutstiles(X).StartX, cutoutstiles(X).StartY)
                    End If
                    'Transfer pts() to field of cutoutstiles
                    cutoutstiles(X).oSegs = pts
                Next

            Else
                'Glass Setup'

                ReDim Preserve cutoutstiles(UBound(cutoutstiles) + NumofAstragals - 1)
                ' In the row layout each cutout is placed by stile and panel widths accumulated
                ' from the left and divided by NumofAstragals, then widened back to PanelWidth
                ' around that centre.
                For X = 1 To NumofAstragals
                    If X = 1 Then
                        ' Example with StartX 0, NumofAstragals 2, StileWidth 4 and PanelWidth 10:
                        ' StartX = 4 / 2 = 2 and EndX = 14 / 2 = 7, a span 5 wide centred at 4.5.
                        cutoutstiles(X - 1).StartX = (instartx + (StileWidth)) / NumofAstragals

                        cutoutstiles(X - 1).EndX = (instartx + StileWidth + (PanelWidth)) / NumofAstragals

                        ' pitchwidth restores the width lost to the division: 10 - 5 = 5, so the
                        ' span becomes -0.5 to 9.5 around the same centre. pitchwidth is an
                        ' Integer, so a half value rounds to even; with PanelWidth 9, 4.5 becomes
                        ' 4 and the final width is 8.5.
                        pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                        cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                        cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)

                    ElseIf DoorTyp = "Single" Then
                        cutoutstiles(X - 1).StartX = ((instartx + (StileWidth * 2) + (PanelWidth))) / NumofAstragals
                        cutoutstiles(X - 1).EndX = ((instartx + (StileWidth * 2) + (PanelWidth * 2))) / NumofAstragals

                        pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                        cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                        cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                    ElseIf (DoorTyp = "Double" And NumofAstragals = 2) Or (DoorTyp = "Garden" And NumofAstragals = 2) Or (DoorTyp = "Triple" And NumofAstragals = 3) Or (DoorTyp = "Quad" And NumofAstragals = 4) Then
                        If X = 2 Then
                            ' Cutout n's left edge lies after n - 1 astragals, 2n - 1 stiles (a
                            ' stile on both sides of each door) and n - 1 panels. This X = 2
                            ' branch gives the same numbers as the general formula below evaluated
                            ' at X = 2.
                            cutoutstiles(X - 1).StartX = ((instartx + AstragalThickness + (StileWidth * 3) + (PanelWidth))) / NumofAstragals

                            cutoutstiles(X - 1).EndX = ((instartx + AstragalThickness + (StileWidth * 3) + (PanelWidth * 2))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                        Else
                            ' This is the general form for n of 3 or more: n = 3 puts 2 astragals,
                            ' 5 stiles and 2 panels before the left edge.
                            cutoutstiles(X - 1).StartX = ((instartx + (AstragalThickness * (X - 1)) + (StileWidth * ((X * 2) - 1)) + (PanelWidth * (X - 1)))) / NumofAstragals
                            cutoutstiles(X - 1).EndX = ((instartx + (AstragalThickness * (X - 1)) + (StileWidth * ((X * 2) - 1)) + (PanelWidth * (X)))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                        End If
                    ElseIf DoorTyp = "Single" Or (DoorTyp = "Double" And NumofAstragals = 4) Or (DoorTyp = "Garden" And NumofAstragals = 4) Or (DoorTyp = "Triple" And NumofAstragals = 6) Or (DoorTyp = "Quad" And NumofAstragals = 8) Then

                        If X = 2 Then
                            cutoutstiles(X - 1).StartX = ((instartx + (StileWidth * 2) + (PanelWidth))) / NumofAstragals
                            cutoutstiles(X - 1).EndX = ((instartx + (StileWidth * 2) + (PanelWidth * 2))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)

                        ElseIf X = 3 Then
                            ' X = 3 opens door 2, with 1 astragal, 4 stiles and 2 panels before
                            ' it.
                            cutoutstiles(X - 1).StartX = ((instartx + AstragalThickness + (StileWidth * 4) + (PanelWidth * 2))) / NumofAstragals

                            cutoutstiles(X - 1).EndX = ((instartx + AstragalThickness + (StileWidth * 4) + (PanelWidth * 3))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)

                        ElseIf X = 4 Then
                            cutoutstiles(X - 1).StartX = ((instartx + AstragalThickness + (StileWidth * 5) + (PanelWidth * 3))) / NumofAstragals

                            cutoutstiles(X - 1).EndX = ((instartx + AstragalThickness + (StileWidth * 5) + (PanelWidth * 4))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                        ElseIf X = 5 Then ' glass 5 of 6 '2x3 panel'
                            ' X = 5 opens door 3, with 2 astragals, 7 stiles and 4 panels before
                            ' it.
                            cutoutstiles(X - 1).StartX = ((instartx + (AstragalThickness * 2) + (StileWidth * 7) + (PanelWidth * 4))) / NumofAstragals

                            cutoutstiles(X - 1).EndX = ((instartx + (AstragalThickness * 2) + (StileWidth * 7) + (PanelWidth * 5))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                        ElseIf X = 6 Then
                            cutoutstiles(X - 1).StartX = ((instartx + (AstragalThickness * 2) + (StileWidth * 8) + (PanelWidth * 5))) / NumofAstragals

                            cutoutstiles(X - 1).EndX = ((instartx + (AstragalThickness * 2) + (StileWidth * 8) + (PanelWidth * 6))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                        ElseIf X = 7 Then
                            ' X = 7 opens door 4, with 3 astragals, 10 stiles and 6 panels before
                            ' it.
                            cutoutstiles(X - 1).StartX = ((instartx + (AstragalThickness * 3) + (StileWidth * 10) + (PanelWidth * 6))) / NumofAstragals

                            cutoutstiles(X - 1).EndX = ((instartx + (AstragalThickness * 3) + (StileWidth * 10) + (PanelWidth * 7))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                        ElseIf X = 8 Then
                            cutoutstiles(X - 1).StartX = ((instartx + (AstragalThickness * 3) + (StileWidth * 11) + (PanelWidth * 7))) / NumofAstragals

                            cutoutstiles(X - 1).EndX = ((instartx + (AstragalThickness * 3) + (StileWidth * 11) + (PanelWidth * 8))) / NumofAstragals

                            pitchwidth = PanelWidth - ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX))

                            cutoutstiles(X - 1).StartX = cutoutstiles(X - 1).StartX - (pitchwidth / 2)
                            cutoutstiles(X - 1).EndX = cutoutstiles(X - 1).EndX + (pitchwidth / 2)
                        End If
                    End If
                    ' Every row-layout cutout spans the same height, Row - PanelHeight to Row.
                    cutoutstiles(X - 1).StartY = Row - PanelHeight
                    cutoutstiles(X - 1).EndY = Row
                    ' The shapes match the paired layout above, built on cutoutstiles(X - 1)
                    ' because this loop counts from 1.
                    If ColorStr <> "Rectangle" And GlassRadius Then

                        Select Case ColorStr.ToUpper
                            Case "Half Round".ToUpper

                                ReDim pts(1)
                                pts(0).Seg = New RadiusSegment(PanelWidth / 2, cutoutstiles(X - 1).StartX + ((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX) / 2), cutoutstiles(X - 1).EndY - (PanelWidth / 2), Math.PI, 0)
                                pts(1).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY)
                            Case "Round Top".ToUpper
                                Dim RoundGlassHeight As Single = PanelWidth / 2
                                ReDim pts(3)
                                pts(0).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY + RoundGlassHeight, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY)
                                pts(1).Seg = New RadiusSegment(RoundGlassHeight, cutoutstiles(X - 1).StartX + (((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX) / 2)), cutoutstiles(X - 1).EndY - RoundGlassHeight, 180, 360)
                                pts(2).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY - RoundGlassHeight, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY)
                                pts(3).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY)

                            Case "Camber Top".ToUpper
                                Dim CamberGlassHeight As Single
                                Dim CamberGlassRadius As Single
                                CamberGlassHeight = Math.Sqrt(((PanelWidth * PanelWidth) / 2))
                                CamberGlassRadius = CamberGlassHeight - (PanelWidth / 2)
                                ReDim pts(3)
                                pts(0).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY + CamberGlassRadius, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY)
                                pts(1).Seg = New RadiusSegment(CamberGlassHeight, cutoutstiles(X - 1).StartX + (((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX) / 2)), cutoutstiles(X - 1).EndY - CamberGlassHeight, 45, 135)
                                pts(2).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY - CamberGlassRadius, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY)
                                pts(3).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY)
                            Case "Scroll Top".ToUpper
                                Dim ScrollGlassHeight As Single
                                Dim ScrollGlassRadius As Single = 10.875
                                Dim Remaintempterm As Single
                                Remaintempterm = (PanelWidth - ScrollGlassRadius) / 2
                                ScrollGlassHeight = 0
                                ScrollGlassHeight = ScrollGlassRadius - Math.Sqrt(((ScrollGlassRadius * ScrollGlassRadius) / 2))
                                ReDim pts(5)
                                pts(0).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY)
                                pts(1).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY - ScrollGlassHeight, cutoutstiles(X - 1).StartX + Remaintempterm, cutoutstiles(X - 1).EndY - ScrollGlassHeight)
                                pts(2).Seg = New RadiusSegment(ScrollGlassRadius, cutoutstiles(X - 1).StartX + (((cutoutstiles(X - 1).EndX - cutoutstiles(X - 1).StartX) / 2)), cutoutstiles(X - 1).EndY - ScrollGlassRadius, 45, 135)
                                pts(3).Seg = New LineSegment(cutoutstiles(X - 1).EndX - Remaintempterm, cutoutstiles(X - 1).EndY - ScrollGlassHeight, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY - ScrollGlassHeight)
                                pts(4).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY)
                                pts(5).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY)

                            Case "Full Oval".ToUpper
                                Dim ocs As Collection
                                Dim hptgrid As Collection
                                Dim pt0 As Point
                                Dim pt1 As Point
                                Dim pt2 As Point
                                Dim pt3 As Point
                                Dim x1 As Integer
                                Dim y As Single
                                Dim lmax As Single
                                Dim lM As Integer
                                Dim ConstantCounter As Integer
                                ocs = New Collection
                                hptgrid = New Collection
                                Lefto = PanelWidth / 2
                                lmax = PanelHeight / 2


                                lM = Math.Floor(Lefto)
                                For x1 = 1 To lM Step 2
                                    y = 0.0
                                    y = Math.Sqrt(1 - x1 / Lefto * (x1 / Lefto)) * lmax
                                    ocs.Add(New Point(x1, y), Nothing, Nothing, Nothing)
                                Next
                                For x1 = 1 To ocs.Count Step 1
                                    pt1 = ocs.Item(x1)
                                    ' This copy of the oval walks the same clockwise path but
                                    ' starts in the lower-left quarter, near the bottom just left
                                    ' of centre.
                                    hptgrid.Add(New Point(-pt1.X, -pt1.Y), Nothing, Nothing, Nothing)
                                Next
                                For x1 = ocs.Count To 1 Step -1
                                    pt2 = ocs.Item(x1)
                                    hptgrid.Add(New Point(-pt2.X, pt2.Y), Nothing, Nothing, Nothing)
                                Next

                                For x1 = 1 To ocs.Count Step 1
                                    pt3 = ocs.Item(x1)

                                    hptgrid.Add(New Point(pt3.X, pt3.Y), Nothing, Nothing, Nothing)
                                Next
                                For x1 = ocs.Count To 1 Step -1
                                    pt0 = ocs.Item(x1)
                                    hptgrid.Add(New Point(pt0.X, -pt0.Y), Nothing, Nothing, Nothing)
                                Next
                                ReDim pts(hptgrid.Count - 1)
                                ConstantCounter = 0
                                For x1 = 1 To hptgrid.Count - 1 Step 1
                                    pts(ConstantCounter).Seg = New LineSegment(cutoutstiles(X - 1).StartX + Lefto + (CType(hptgrid(x1), Point).X), cutoutstiles(X - 1).StartY + lmax + (CType(hptgrid(x1), Point).Y), cutoutstiles(X - 1).StartX + Lefto + (CType(hptgrid(x1 + 1), Point).X), cutoutstiles(X - 1).StartY + lmax + (CType(hptgrid(x1 + 1), Point).Y))
                                    ConstantCounter = ConstantCounter + 1
                                Next
                                pts(ConstantCounter).Seg = New LineSegment(cutoutstiles(X - 1).StartX + Lefto + (CType(hptgrid(hptgrid.Count), Point).X), cutoutstiles(X - 1).StartY + lmax + (CType(hptgrid(hptgrid.Count), Point).Y), cutoutstiles(X - 1).StartX + Lefto + (CType(hptgrid(1), Point).X), cutoutstiles(X - 1).StartY + lmax + (CType(hptgrid(1), Point).Y))
                            Case Else
                                ReDim pts(3)
                                pts(0).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY)
                                pts(1).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY)
                                pts(2).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY)
                                pts(3).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY)
                        End Select


                    Else


                        ReDim pts(3)
                        pts(0).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY)
                        pts(1).Seg = New LineSegment(cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).EndY, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY)
                        pts(2).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).EndY, cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY)
                        pts(3).Seg = New LineSegment(cutoutstiles(X - 1).EndX, cutoutstiles(X - 1).StartY, cutoutstiles(X - 1).StartX, cutoutstiles(X - 1).StartY)


                    End If
                    'Transfer pts() to field of cutoutstiles
                    cutoutstiles(X - 1).oSegs = pts
                Next
            End If

            ''New Panel for Glass''
            ''Search for Glass Thickness
            Dim PrefitSides As Single
            ' Panel Prefit is the inset from the cutout outline to the second, daylight outline;
            ' it is 0 when absent.
            If Not m_AL("Panel Prefit") Is Nothing Then
                PrefitSides = CSng(m_AL("Panel Prefit").f)
            End If
            Dim tpanel As Glass
            ' Each cutout gets one layer and one Glass object. UBound + 1 is the cutout count, and
            ' an empty cutoutstiles runs no passes.
            For ProfileCount As Integer = 1 To UBound(cutoutstiles) + 1
                Dim PLayer As RenderControl.Primes.LayerContainer = New RenderControl.Primes.LayerContainer("Glass " & ProfileCount)
                ' A fresh Glass is made when rebuilding or when the stored list has run out;
                ' otherwise the next stored one is reused and edited in place. Fresh objects are
                ' added to glass only when rebuilding. When rebuilding, glass ends with one object
                ' per cutout, which in the paired layout is twice Glass Num Wide, so the next
                ' call's count test rebuilds again.
                If Flagrecreate = True Or glass.Count <= counter Then
                    tpanel = New Glass
                Else
                    tpanel = glass.Item(counter)
                    counter = counter + 1
                End If
                ' Earlier primes and segment lists are cleared first, so a reused Glass ends up
                ' holding only this call's outlines.
                tpanel.oPC.ClearPrimes()
                tpanel.DOSegments.Clear()
                tpanel.GlassSegments.Clear()
                Dim GlassType As Integer = -1
                Dim CS As CompSettings
                ' There are two passes: GlassType 0 computes the cutout outline itself and
                ' GlassType 1 the outline inset by PrefitSides. PLayer is re-created on each pass,
                ' but only pass 0 adds its layer.
                While GlassType < 1
                    PLayer = New RenderControl.Primes.LayerContainer("Glass " & ProfileCount)
                    GlassType = GlassType + 1
                    If GlassType = 0 Then
                        ' CS is only given these three offsets. Its thicknesses stay 0, and every
                        ' construction-type field stays Miter, the first ConstructionType value.
                        CS.HeadO = 0
                        CS.SideO = 0
                        CS.SillO = 0
                    Else
                        ' Negative offsets move each edge inward. For a 10 by 20 rectangle at the
                        ' origin with prefit 0.25, GetConnectionLoc places the top edge's start at
                        ' (0.25, 19.75), so the inset outline is 9.5 by 19.5 and arcs lose 0.25 of
                        ' radius.
                        CS.HeadO = -PrefitSides
                        CS.SideO = -PrefitSides
                        CS.SillO = -PrefitSides
                    End If

                    Dim Seg() As CompSegment
                    ' CalcCompLengths writes into the array it is given and returns that same
                    ' array. This pass therefore overwrites the points the previous pass left in
                    ' the cutout's segments, and Seg is read only within the pass that produced
                    ' it.
                    Seg = CalcCompLengths(cutoutstiles(ProfileCount - 1).oSegs, CS)
                    Dim prefiteam As PrimeFill
                    prefiteam = 0
                    Dim prefitdr As New DrawRegion(prefiteam)
                    For X = 0 To UBound(Seg)
                        ' OSRadius > 0 marks an arc, because CalcCompLengths sets it only for
                        ' radius segments. The start angle is measured to the segment's end point,
                        ' and the sweep is the positive difference between the two endpoint
                        ' angles.
                        If Seg(X).OSRadius > 0 Then
                            Dim tempstart As Double
                            Dim tempend As Double
                            Dim temparcangle As Double
                            tempstart = GetAngle(Seg(X).RadSeg.CenterX, Seg(X).RadSeg.CenterY, Seg(X).EndPoint.X, Seg(X).EndPoint.Y)
                            tempend = GetAngle(Seg(X).RadSeg.CenterX, Seg(X).RadSeg.CenterY, Seg(X).StartPoint.X, Seg(X).StartPoint.Y)
                            If tempend > tempstart Then
                                temparcangle = (tempend - tempstart)
                            Else
                                temparcangle = (tempstart - tempend)
                            End If
                            ' Equal endpoint angles mean a closed circle, so the sweep becomes 2π.
                            If temparcangle = 0 Then temparcangle = (Math.PI * 2)

                            prefitdr.AddArc(Seg(X).RadSeg.CenterX, Seg(X).RadSeg.CenterY, Seg(X).OSRadius, CSng(tempstart), CSng(temparcangle))

                            ' Pass 0 stores the outline in GlassSegments and pass 1 in DOSegments,
                            ' both on the same Glass object.
                            If GlassType = 0 Then
                                tpanel.GlassSegments.AddRadiusSegment(Seg(X).OSRadius, Seg(X).RadSeg.CenterX, Seg(X).RadSeg.CenterY, CSng(tempstart), CSng(temparcangle))
                            ElseIf GlassType = 1 Then
                                tpanel.DOSegments.AddRadiusSegment(Seg(X).OSRadius, Seg(X).RadSeg.CenterX, Seg(X).RadSeg.CenterY, CSng(tempstart), CSng(temparcangle))

                            End If

                        Else
                            prefitdr.AddLine(Seg(X).StartPoint.X, Seg(X).StartPoint.Y, Seg(X).EndPoint.X, Seg(X).EndPoint.Y)
                            If GlassType = 0 Then
                                '-------Save Segments-----------'
                                tpanel.GlassSegments.AddLineSegment(Seg(X).StartPoint.X, Seg(X).StartPoint.Y, Seg(X).EndPoint.X, Seg(X).EndPoint.Y)
                            ElseIf GlassType = 1 Then
                                '------Save Daylightsegments-------'
                                tpanel.DOSegments.AddLineSegment(Seg(X).StartPoint.X, Seg(X).StartPoint.Y, Seg(X).EndPoint.X, Seg(X).EndPoint.Y)
                            End If
                        End If
                    Next

                    ' Half Round is recorded only while GlassRadius is True. Full Oval, Scroll Top
                    ' and Round Top are recorded whatever GlassRadius is, and Camber Top or any
                    ' other text is recorded as Rectangle. These comparisons are case-sensitive,
                    ' unlike the shape Select above.
                    If ColorStr = "Half Round" And GlassRadius Then
                        tpanel.GlassShape = WindowTypes.HalfRound
                    ElseIf ColorStr = "Full Oval" Then
                        tpanel.GlassShape = WindowTypes.FullOval
                    ElseIf ColorStr = "Scroll Top" Then
                        tpanel.GlassShape = WindowTypes.ScrollTop
                    ElseIf ColorStr = "Round Top" Then
                        tpanel.GlassShape = WindowTypes.RoundTop
                    Else

                        tpanel.GlassShape = WindowTypes.Rectangle
                    End If
                    If GlassType = 0 Then

                        ' Pass 0 takes the outline's position from segment 0's start point and its
                        ' width from the overall width that CalcCompLengths stores on element 0.
                        tpanel.StartX = Seg(0).StartPoint.X
                        tpanel.StartY = Seg(0).StartPoint.Y
                        tpanel.Width = Seg(0).OAWidth

                        Select Case tpanel.GlassShape
                            Case WindowTypes.HalfRound
                                ' The Half Round height is taken as the arc's offset radius; the
                                ' arc is segment 0.
                                tpanel.Height = Seg(0).OSRadius
                            Case WindowTypes.FullOval, WindowTypes.ScrollTop, WindowTypes.RoundTop
                                ' The names cross axes: TopVal collects the smallest X, RightVal
                                ' the largest X, LeftVal the smallest Y and BottomVal the largest
                                ' Y. The starting values 99999 and 0 hold only for coordinates
                                ' between 0 and 99999.
                                Dim TopVal As Single = 99999
                                Dim LeftVal As Single = 99999
                                Dim RightVal As Single = 0
                                Dim BottomVal As Single = 0
                                Dim TempHeight As Single
                                For Each SegmentVersion As CompSegment In Seg
                                    If SegmentVersion.OSRadius > 0 Then
                                        Select Case tpanel.GlassShape
                                            Case WindowTypes.ScrollTop
                                                ' For a scroll arc the upper bound allows a rise of
                                                ' R - R / √2 above its start point, about 3.185 for
                                                ' R 10.875.
                                                TempHeight = SegmentVersion.OSRadius - (Math.Sqrt((SegmentVersion.OSRadius * SegmentVersion.OSRadius) / 2))
                                                If SegmentVersion.StartPoint.Y < LeftVal Then
                                                    LeftVal = SegmentVersion.StartPoint.Y
                                                End If
                                                If SegmentVersion.StartPoint.Y + TempHeight > BottomVal Then BottomVal = (SegmentVersion.StartPoint.Y + TempHeight)
                                                If SegmentVersion.EndPoint.Y < LeftVal Then
                                                    LeftVal = SegmentVersion.EndPoint.Y
                                                End If
                                                If SegmentVersion.EndPoint.Y > BottomVal Then BottomVal = SegmentVersion.EndPoint.Y
                                            Case WindowTypes.RoundTop
                                                ' For Round Top each arc end adds its Y plus
                                                ' OSRadius to both bounds.
                                                If SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius < LeftVal Then LeftVal = (SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius)
                                                If SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius > BottomVal Then BottomVal = (SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius)
                                                If SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius < LeftVal Then LeftVal = (SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius)
                                                If SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius > BottomVal Then BottomVal = (SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius)
                                        End Select
                                    Else
                                        ' Line segments add their end Y values directly; a Full
                                        ' Oval is all lines, so it is bounded this way.
                                        If SegmentVersion.StartPoint.Y < LeftVal Then LeftVal = SegmentVersion.StartPoint.Y
                                        If SegmentVersion.StartPoint.Y > BottomVal Then BottomVal = SegmentVersion.StartPoint.Y
                                        If SegmentVersion.EndPoint.Y < LeftVal Then LeftVal = SegmentVersion.EndPoint.Y
                                        If SegmentVersion.EndPoint.Y > BottomVal Then BottomVal = SegmentVersion.EndPoint.Y
                                    End If
                                    If SegmentVersion.StartPoint.X < TopVal Then TopVal = SegmentVersion.StartPoint.X
                                    If SegmentVersion.StartPoint.X > RightVal Then RightVal = SegmentVersion.StartPoint.X
                                    If SegmentVersion.EndPoint.X < TopVal Then TopVal = SegmentVersion.EndPoint.X
                                    If SegmentVersion.EndPoint.X > RightVal Then RightVal = SegmentVersion.EndPoint.X
                                Next
                                tpanel.StartX = TopVal
                                tpanel.StartY = LeftVal
                                tpanel.Width = RightVal - TopVal
                                tpanel.Height = BottomVal - LeftVal

                            Case Else
                                ' Other shapes take the overall height that CalcCompLengths
                                ' computed on element 0.
                                tpanel.Height = Seg(0).OAHeight
                        End Select

                        ' With a glass image named, the outline shows that image over a
                        ' transparent fill only when the Glass Image Name 1 file exists, and is
                        ' filled white otherwise. Without a glass image, the path \\White.jpg is
                        ' set as the outline's image.
                        If GlassHere Then
                            Dim randomnumber As String = ""
                            Dim dictionary As String = ""
                            dictionary = m_AL("Glass Image Name").sB
                            randomnumber = m_AL("Glass Image Name 1").sB

                            If System.IO.File.Exists(randomnumber) Then
                                prefitdr.Fill = Color.Transparent
                                prefitdr.LineStyle = CShort(4)
                                prefitdr.SetImage(dictionary)
                            Else
                                prefitdr.Fill = Color.White
                            End If
                        Else
                            prefitdr.SetImage("\\White.jpg")
                        End If


                    ElseIf GlassType = 1 Then
                        ' Pass 1 records the inset outline's box in the DO fields, the same way
                        ' pass 0 filled StartX, StartY, Width and Height.
                        tpanel.DOStartX = Seg(0).StartPoint.X
                        tpanel.DOStartY = Seg(0).StartPoint.Y
                        tpanel.DOWidth = Seg(0).OAWidth

                        Select Case tpanel.GlassShape
                            Case WindowTypes.HalfRound
                                tpanel.DOHeight = Seg(0).OSRadius
                            Case WindowTypes.FullOval, WindowTypes.ScrollTop, WindowTypes.RoundTop
                                Dim TopVal As Single = 99999
                                Dim LeftVal As Single = 99999
                                Dim RightVal As Single = 0
                                Dim BottomVal As Single = 0
                                Dim TempHeight As Single
                                For Each SegmentVersion As CompSegment In Seg
                                    If SegmentVersion.OSRadius > 0 Then
                                        Select Case tpanel.GlassShape
                                            Case WindowTypes.ScrollTop
                                                TempHeight = SegmentVersion.OSRadius - (Math.Sqrt((SegmentVersion.OSRadius * SegmentVersion.OSRadius) / 2))
                                                If SegmentVersion.StartPoint.Y < LeftVal Then
                                                    LeftVal = SegmentVersion.StartPoint.Y
                                                End If
                                                If SegmentVersion.StartPoint.Y + TempHeight > BottomVal Then BottomVal = (SegmentVersion.StartPoint.Y + TempHeight)
                                                If SegmentVersion.EndPoint.Y < LeftVal Then
                                                    LeftVal = SegmentVersion.EndPoint.Y
                                                End If
                                                If SegmentVersion.EndPoint.Y > BottomVal Then BottomVal = SegmentVersion.EndPoint.Y
                                            Case WindowTypes.RoundTop
                                                If SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius < LeftVal Then LeftVal = (SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius)
                                                If SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius > BottomVal Then BottomVal = (SegmentVersion.StartPoint.Y + SegmentVersion.OSRadius)
                                                If SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius < LeftVal Then LeftVal = (SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius)
                                                If SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius > BottomVal Then BottomVal = (SegmentVersion.EndPoint.Y + SegmentVersion.OSRadius)
                                        End Select
                                    Else
                                        If SegmentVersion.StartPoint.Y < LeftVal Then LeftVal = SegmentVersion.StartPoint.Y
                                        If SegmentVersion.StartPoint.Y > BottomVal Then BottomVal = SegmentVersion.StartPoint.Y
                                        If SegmentVersion.EndPoint.Y < LeftVal Then LeftVal = SegmentVersion.EndPoint.Y
                                        If SegmentVersion.EndPoint.Y > BottomVal Then BottomVal = SegmentVersion.EndPoint.Y
                                    End If
                                    If SegmentVersion.StartPoint.X < TopVal Then TopVal = SegmentVersion.StartPoint.X
                                    If SegmentVersion.StartPoint.X > RightVal Then RightVal = SegmentVersion.StartPoint.X
                                    If SegmentVersion.EndPoint.X < TopVal Then TopVal = SegmentVersion.EndPoint.X
                                    If SegmentVersion.EndPoint.X > RightVal Then RightVal = SegmentVersion.EndPoint.X
                                Next
                                tpanel.DOStartX = TopVal
                                tpanel.DOStartY = LeftVal
                                tpanel.DOWidth = RightVal - TopVal
                                tpanel.DOHeight = BottomVal - LeftVal

                            Case Else
                                tpanel.DOHeight = Seg(0).OAHeight
                        End Select

                    End If
                    ' Only the pass 0 outline is drawn from here; the inset outline is drawn below
                    ' from DOSegments.
                    If GlassType = 0 Then
                        PLayer.AddPrime(prefitdr)
                        oALLayers.Add(PLayer)

                    End If
                End While

                ' tpanel is always set at this point. Glass objects are stored only when
                ' rebuilding; reused ones are already in the list.
                If Not tpanel Is Nothing Then
                    If Flagrecreate Then
                        glass.Add(tpanel)
                    End If

                    '=================================================Send Daylightopening'
                    Dim fPDR As RenderControl.Primes.DrawRegion
                    If GlassHere Then
                        fPDR = New RenderControl.Primes.DrawRegion(0)
                    Else
                        fPDR = New RenderControl.Primes.DrawRegion(2)
                    End If
                    Dim FL As ISegment
                    ' The inset outline is rebuilt from the segments stored on the Glass.
                    ' SegmentType 0 is a line, and any other type is treated as an arc.
                    For Each FL In tpanel.DOSegments
                        If FL.SegmentType = 0 Then
                            Dim FLS As LineSegment = DirectCast(FL, LineSegment)
                            fPDR.AddLine(FLS.StartX, FLS.StartY, FLS.EndX, FLS.EndY)
                        Else
                            Dim FLS As RadiusSegment = DirectCast(FL, RadiusSegment)
                            fPDR.AddArc(FLS.CenterX, FLS.CenterY, FLS.Radius, FLS.StartAngle, FLS.EndAngle)
                        End If
                    Next

                    Dim bLook As String = "Daylight Opening"
                    ' With no glass image the inset outline is always added as a Daylight Opening
                    ' layer. With an image it is added, as Glass Overlay with \\notfound.jpg, only
                    ' when the Glass Image Name 1 file does not exist. When that file exists, no
                    ' layer is added for the inset outline.
                    If GlassHere Then
                        Dim RandomNumbert As String = ""
                        Dim OverlayDictionary As String = ""
                        OverlayDictionary = m_AL("Glass Image Name").sB
                        RandomNumbert = m_AL("Glass Image Name 1").sB
                        bLook = "Glass Overlay"
                        If Not System.IO.File.Exists(RandomNumbert) Then
                            fPDR.SetImage("\\notfound.jpg")
                            Dim fGlass As New RenderControl.Primes.LayerContainer(bLook)
                            fGlass.AddPrime(fPDR)
                            oALLayers.Add(fGlass)
                        End If
                    Else
                        Dim fGlass As New RenderControl.Primes.LayerContainer(bLook)
                        fGlass.AddPrime(fPDR)
                        oALLayers.Add(fGlass)
                    End If

                    ' tpanel is cleared so the next cutout starts from its own Glass object.
                    tpanel = Nothing
                End If
            Next

        End If
        ' The Inserts layer repeats each door opening's rectangle and is added after the glass and
        ' image layers.
        Dim InsertLayer As RenderControl.Primes.LayerContainer
        InsertLayer = New RenderControl.Primes.LayerContainer("Inserts")
        For X = 1 To UBound(insert)
            Dim br As New RenderControl.Primes.DrawRegion
            br.AddLine(insert(X).StartX, insert(X).StartY, insert(X).StartX, insert(X).EndY)
            br.AddLine(insert(X).StartX, insert(X).EndY, insert(X).EndX, insert(X).EndY)
            br.AddLine(insert(X).EndX, insert(X).EndY, insert(X).EndX, insert(X).StartY)
            br.AddLine(insert(X).EndX, insert(X).StartY, insert(X).StartX, insert(X).StartY)
            InsertLayer.AddPrime(br)
        Next
        oALLayers.Add(InsertLayer)
        Dim PatternImagelayer As RenderControl.Primes.LayerContainer
        PatternImagelayer = New RenderControl.Primes.LayerContainer("Pattern Images")
        Dim widrepeat As Single = 8
        Dim heightrepeat As Single = 20
        oALLayers.Add(PatternImagelayer)
        Dim OperationLayer As RenderControl.Primes.LayerContainer
        OperationLayer = New RenderControl.Primes.LayerContainer("Operation")
        ' Swing marks and the acrylic block grid are handled door by door in this one loop.
        For X = 1 To DoorCount
            If insert(X).Operation = "Left" Then
                ' Left draws two lines from the left edge's midpoint to the two right corners, a
                ' wedge with its point on the left; Right mirrors it, with the point at the right
                ' edge's midpoint. Any other Operation value draws nothing. The Contains test adds
                ' the shared layer only once.
                OperationLayer.AddPrime(New RenderControl.Primes.DrawLine(insert(X).StartX, insert(X).StartY + (insert(X).Height / 2), insert(X).StartX + insert(X).Width, insert(X).StartY, 0, Color.Blue, 1))
                OperationLayer.AddPrime(New RenderControl.Primes.DrawLine(insert(X).StartX, insert(X).StartY + (insert(X).Height / 2), insert(X).StartX + insert(X).Width, insert(X).EndY, 0, Color.Blue, 1))
                If Not oALLayers.Contains(OperationLayer) Then oALLayers.Add(OperationLayer)
            ElseIf insert(X).Operation = "Right" Then
                OperationLayer.AddPrime(New RenderControl.Primes.DrawLine(insert(X).StartX, insert(X).StartY, insert(X).StartX + insert(X).Width, insert(X).StartY + (insert(X).Height / 2), 0, Color.Blue, 1))
                OperationLayer.AddPrime(New RenderControl.Primes.DrawLine(insert(X).StartX, insert(X).EndY, insert(X).StartX + insert(X).Width, insert(X).StartY + (insert(X).Height / 2), 0, Color.Blue, 1))
                If Not oALLayers.Contains(OperationLayer) Then oALLayers.Add(OperationLayer)

            End If
            ' Both acrylic keys must be present. The Num Wide value goes into InHeightNum and
            ' splits the width; the Num High value goes into InWidtNum and splits the height.
            If Not IsNothing(m_AL("Acrylic Block Num Wide")) And Not IsNothing(m_AL("Acrylic Block Num High")) Then
                InHeightNum = CInt(m_AL("Acrylic Block Num Wide").f)
                InWidtNum = CInt(m_AL("Acrylic Block Num High").f)

            End If
            ' Blocks are drawn only when both counts are positive.
            If InHeightNum > 0 And InWidtNum > 0 Then
                'Insert Goes Here

                Dim InsertBlocks As New RenderControl.Primes.LayerContainer("Blocks")
                Dim totwidth As Single
                Dim totheight As Single
                Dim widthset As Single
                Dim heightset As Single
                totwidth = insert(X).EndX - insert(X).StartX
                totheight = insert(X).EndY - insert(X).StartY
                ' An opening 33 by 77 with 3 wide and 7 high gives cells 11 by 11, with 2 vertical
                ' and 6 horizontal dividers. A count of 1 draws no divider in that direction. Each
                ' door gets its own Blocks layer.
                widthset = totwidth / InHeightNum
                heightset = totheight / InWidtNum
                For widthcount As Single = 1 To InHeightNum - 1
                    InsertBlocks.AddPrime(New RenderControl.Primes.DrawLine(insert(X).StartX + (widthset * widthcount), insert(X).StartY, insert(X).StartX + (widthset * widthcount), insert(X).EndY, 0, Color.White, 1))
                Next
                For heightcount As Single = 1 To InWidtNum - 1
                    InsertBlocks.AddPrime(New RenderControl.Primes.DrawLine(insert(X).StartX, insert(X).StartY + (heightset * heightcount), insert(X).EndX, insert(X).StartY + (heightset * heightcount), 0, Color.White, 1))
                Next

                oALLayers.Add(InsertBlocks)
            End If
        Next

        'Drilling Related
        Dim FDrillLayer As RenderControl.Primes.LayerContainer
        ' One Bore Detail layer collects the lock and DB bore circles for every door. Like the
        ' frame layer, it is added to oALLayers once for each circle that qualifies.
        FDrillLayer = New RenderControl.Primes.LayerContainer("Bore Detail")
        For X = 1 To DoorCount
            Dim boa As Double = 0.0
            Dim bob As Double = (2 * Math.PI)
            Dim SteelOff As Single = 1.5
            Dim centery As Single
            Dim Dictr As DrawRegion
            Dim dppr As DrawRegion
            ' centerx is declared inside the loop without an initializer, and VB keeps such a
            ' local's value from the previous iteration. So when door X has no lock bore, the DB
            ' step below sees the previous door's centerx.
            Dim centerx As Single
            ' Bores are centred at half the opening height.
            centery = (insert(X).StartY + (insert(X).Height / 2))

            Dictr = New DrawRegion
            Dictr.Fill = Color.Black
            ' The circle sits SteelOff (1.5) plus its radius in from the Lock Side edge. Lock Side
            ' is read without a Nothing test, and any value but Left means the right edge.
            ' Example: opening 2 to 35, diameter 2.125, right side: centre x = 35 - 1.5 - 1.0625 =
            ' 32.4375.
            If Not IsNothing(m_AL("Lock Bore Diameter " & X)) Then
                BoreHeight = m_AL("Lock Bore Diameter " & X).f
                If BoreHeight > 0 Then
                    If m_AL("Lock Side " & X).sB = "Left" Then
                        centerx = insert(X).StartX + SteelOff + (BoreHeight / 2)
                    Else
                        centerx = insert(X).EndX - SteelOff - (BoreHeight / 2)
                    End If
                    ' The sweep passed is a full turn rounded down by GetDecimal to a multiple of
                    ' 0.0078125, which gives 6.28125 rather than 2π.
                    Dictr.AddArc(CSng(centerx), CSng(centery), CSng((BoreHeight / 2)), CSng(boa), GetDecimal(CType((bob - boa), Single), CType(0.0078125, Single), RoundDirection.Down))
                    FDrillLayer.AddPrime((Dictr))
                    oALLayers.Add(FDrillLayer)
                End If
            End If
            dppr = New DrawRegion
            dppr.Fill = Color.Black
            ' The DB bore reuses the lock bore's centre x when one was set; otherwise it computes
            ' x the same way from its own diameter. It is centred at centery + BoreDistance,
            ' toward the head in these coordinates.
            If Not IsNothing(m_AL("DB Bore Diameter " & X)) And Not IsNothing(m_AL("DB Bore Location " & X)) Then
                BoreHeight = CSng(m_AL("DB Bore Diameter " & X).f)
                BoreDistance = CSng(m_AL("DB Bore Location " & X).f)

                If BoreHeight > 0 And BoreDistance > 0 Then
                    If m_AL("Lock Side " & X).sB = "Left" Then
                        If centerx <= 0 Then
                            centerx = insert(X).StartX + SteelOff + (BoreHeight / 2)
                        End If
                    Else
                        If centerx <= 0 Then
                            centerx = insert(X).EndX - SteelOff - (BoreHeight / 2)
                        End If
                    End If
                    Dim newcenter As Single
                    newcenter = centery + BoreDistance
                    ' Only door 1 gets the DB circle, but the layer is added for any door whose DB
                    ' values are both positive.
                    If X = 1 Then
                        dppr.AddArc(CSng(centerx), CSng(newcenter), CSng((BoreHeight / 2)), CSng(boa), GetDecimal(CType((bob - boa), Single), CType(0.0078125, Single), RoundDirection.Down))
                        FDrillLayer.AddPrime(dppr)
                    End If
                    oALLayers.Add(FDrillLayer)
                End If
            End If
        Next

        Dim tLayer As RenderControl.Primes.LayerContainer
        tLayer = New RenderControl.Primes.LayerContainer("Text Overlay")
        ' The caption starts at x 0 and 5 above FrameHeight, independent of StartX and StartY, and
        ' is drawn bold at size AddDepth.
        If FrameHeight > 0 And FrameWidth > 0 Then
            If Not sAddLine = "" Then
                AddTextWithFontStyle(0, FrameHeight + 5, FrameWidth, FrameHeight + 10, sAddLine, AddDepth, FontStyle.Bold, tLayer)
                oALLayers.Add(tLayer)
            End If
        End If
        Return SaveClass
    End Function

    ''' <summary>
    ''' GetDecimal splits Number into a whole part and a fraction and snaps the fraction to a
    ''' multiple of Tolerance. For Up or Down it then moves one step so the result lands on the
    ''' requested side of the original.
    ''' </summary>
    Private Function GetDecimal(ByVal Number As Single, ByVal Tolerance As Single, Optional ByVal RoundDirection As RoundDirection = RoundDirection.Nearest) As Single
        Dim whole As Single
        Dim num As Single
        Dim Fraction As Single
        Dim ScaledFraction As Single
        Dim ScaledNumber As Single
        Dim Hold As Integer

        ' The whole part is split off the text form of Number at "." or, without one, truncated
        ' toward zero. Negative fractions end up clamped to 0, so -2.5 comes back as -2.
        If InStr(Number, ".") > 0 Then
            whole = Mid(Number, 1, InStr(Number, ".") - 1)
        Else
            whole = Fix(Number)
        End If

        Fraction = Number - whole
        ' Hold is the number of steps per unit: 1 / 0.0078125 = 128. Because Hold is an Integer,
        ' it is rounded when Tolerance does not divide 1 evenly.
        Hold = 1 / Tolerance
        ' CInt rounds half to even. Example: 6.2831855 gives a fraction of 0.2831855, and
        ' 0.2831855 * 128 = 36.2477 rounds to 36, so ScaledNumber is 36 / 128 = 0.28125.
        ScaledFraction = CInt(Fraction * Hold)

        ScaledNumber = ScaledFraction / Hold

        ' Up adds one step when the nearest rounding fell below the fraction; Down subtracts one
        ' when it rose above. In the example 0.28125 is already below 0.2831855, so Down leaves it
        ' and the result is 6.28125.
        If RoundDirection = RoundDirection.Up Then
            If Fraction > ScaledNumber Then
                ScaledNumber = ScaledNumber + Tolerance
            End If
        ElseIf RoundDirection = RoundDirection.Down Then
            If Fraction < ScaledNumber Then
                ScaledNumber = ScaledNumber - Tolerance
            End If
        End If

        ' A non-positive result clamps to 0, and a result of 1 or more carries into the whole
        ' part. Example: 2.996 with 1/128 and Up snaps to 127/128, steps up to 1, and returns 3.
        If ScaledNumber <= 0 Then
            ScaledNumber = 0
        ElseIf ScaledNumber >= 1 Then
            whole = whole + 1
            ScaledNumber = 0
        End If

        ' The text form of a number is never empty, so the result is always whole + ScaledNumber.
        If Len(ScaledNumber) > 0 Then
            num = whole + ScaledNumber
        Else
            num = whole
        End If

        Return num
    End Function
    ''' <summary>
    ''' Builds a LineSegment from the two given points, with no other processing.
    ''' </summary>
    Private Function AddLineSegment(ByVal LSStartX As Single, ByVal LSStartY As Single, ByVal LSEndX As Single, ByVal LSEndY As Single) As LineSegment
        Dim tLineSeg As New LineSegment

        tLineSeg.StartX = LSStartX
        tLineSeg.StartY = LSStartY
        tLineSeg.EndX = LSEndX
        tLineSeg.EndY = LSEndY

        Return tLineSeg

    End Function
    ''' <summary>
    ''' Builds a closed four-line region from a corner point and a size, going up, across, down and
    ''' back, using the given fill.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal p1x As Single, ByVal p1y As Single, ByVal pWidth As Single, ByVal pHeight As Single, ByVal linecolor As System.Drawing.Color, ByVal linestyle As Short, ByVal linewidth As Single, ByVal eFill As RenderControl.Primes.PrimeFill) As RenderControl.Primes.DrawRegion
        Dim RectangleOne As New RenderControl.Primes.DrawRegion(eFill)
        RectangleOne.AddLine(p1x, p1y, p1x, p1y + pHeight)
        RectangleOne.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight)
        RectangleOne.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y)
        RectangleOne.AddLine(p1x + pWidth, p1y, p1x, p1y)

        Return RectangleOne
    End Function
    ''' <summary>
    ''' DrawSurround draws a band around the outline oSegs, one filled region per segment. The inner
    ''' edge is offset inward by the OffsetfromDLO values and the outer edge lies the Width values
    ''' beyond it. Example: head offset 0.5 and head width 2 put the inner edge 0.5 inside and the
    ''' outer edge 1.5 outside a clockwise outline. When oGlass is given, the inner edge is recorded
    ''' as its daylight outline.
    ''' </summary>
    Private Sub DrawSurround(ByVal oSegs() As CompSegment, ByRef oLayer As RenderControl.Primes.LayerContainer, ByRef oFill As RenderControl.Primes.PrimeFill, ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByVal oGlass As Glass = Nothing)
        Dim CS As New CompSettings

        ' The zeroed CompSettings leaves thicknesses and construction types at their defaults, so
        ' only these offsets shape the inner edge.
        CS.HeadO = -SurroundHeadOffsetfromDLO
        CS.SideO = -SurroundSideOffsetfromDLO
        CS.SillO = -SurroundSillOffsetfromDLO
        Dim tArcAngle As Double
        Dim tStartAngle As Double
        Dim tEndAngle As Double
        Dim x As Integer
        Dim DayLightOpeningArray() As CompSegment

        Dim seg() As CompSegment
        seg = CalcCompLengths(oSegs, CS)

        ' The first results are copied field by field because CalcCompLengths writes into oSegs
        ' and returns that same array, so the second call below would otherwise overwrite them.
        For x = 0 To UBound(seg)
            ReDim Preserve DayLightOpeningArray(x)
            DayLightOpeningArray(x).EndPoint = New Point
            DayLightOpeningArray(x).StartPoint = New Point

            DayLightOpeningArray(x).EndAngle = seg(x).EndAngle
            DayLightOpeningArray(x).EndPoint.X = seg(x).EndPoint.X
            DayLightOpeningArray(x).EndPoint.Y = seg(x).EndPoint.Y
            DayLightOpeningArray(x).ISRadius = seg(x).ISRadius
            DayLightOpeningArray(x).Orientation = seg(x).Orientation
            DayLightOpeningArray(x).OSRadius = seg(x).OSRadius
            DayLightOpeningArray(x).StartAngle = seg(x).StartAngle
            DayLightOpeningArray(x).StartPoint.X = seg(x).StartPoint.X
            DayLightOpeningArray(x).StartPoint.Y = seg(x).StartPoint.Y
            DayLightOpeningArray(x).LineSeg = seg(x).LineSeg
            DayLightOpeningArray(x).RadSeg = seg(x).RadSeg
        Next
        ' The overall width and height exist only on element 0, so only those are copied.
        DayLightOpeningArray(0).OAWidth = seg(0).OAWidth
        DayLightOpeningArray(0).OAHeight = seg(0).OAHeight

        ' Width minus offset is positive for a band wider than its inset, which moves the outer
        ' edge outward from the outline.
        CS.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
        CS.SideO = SurroundSideWidth - SurroundSideOffsetfromDLO
        CS.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO

        Dim DOSeg() As CompSegment
        DOSeg = CalcCompLengths(oSegs, CS)
        If Not oGlass Is Nothing Then
            oGlass.DOStartX = DayLightOpeningArray(0).StartPoint.X
            oGlass.DOStartY = DayLightOpeningArray(0).StartPoint.Y
            oGlass.DOWidth = DayLightOpeningArray(0).OAWidth
            oGlass.DOHeight = DayLightOpeningArray(0).OAHeight
        End If
        For x = 0 To UBound(DayLightOpeningArray)
            Dim InRegion As RenderControl.Primes.DrawRegion
            InRegion = New RenderControl.Primes.DrawRegion(oFill)
            ' For an arc, the region is the ring sector between the two offset arcs: the outer
            ' arc, a connector to the inner arc's end, the inner arc swept back with a negated
            ' angle, and a connector back to the outer start.
            If DayLightOpeningArray(x).OSRadius > 0 Then
                'Do a "Simple" Arc
                DOSeg(x).RadSeg.Radius = DOSeg(x).OSRadius
                DayLightOpeningArray(x).RadSeg.Radius = DayLightOpeningArray(x).OSRadius
                tStartAngle = GetAngle(DOSeg(x).RadSeg.CenterX, DOSeg(x).RadSeg.CenterY, DOSeg(x).StartPoint.X, DOSeg(x).StartPoint.Y)
                tArcAngle = GetAngle(DOSeg(x).RadSeg.CenterX, DOSeg(x).RadSeg.CenterY, DOSeg(x).EndPoint.X, DOSeg(x).EndPoint.Y)
                If tArcAngle > tStartAngle Then
                    tEndAngle = (tArcAngle - tStartAngle)
                Else
                    tEndAngle = (tStartAngle - tArcAngle)
                End If
                If tEndAngle = 0 Then tEndAngle = (Math.PI * 2)
                InRegion.AddArc(DOSeg(x).RadSeg.CenterX, DOSeg(x).RadSeg.CenterY, DOSeg(x).OSRadius, CType(tArcAngle, Single), CType(tEndAngle, Single))


                InRegion.AddLine(DOSeg(x).EndPoint.X, DOSeg(x).EndPoint.Y, DayLightOpeningArray(x).EndPoint.X, DayLightOpeningArray(x).EndPoint.Y)
                ' For reversing below...
                tStartAngle = GetAngle(DayLightOpeningArray(x).RadSeg.CenterX, DayLightOpeningArray(x).RadSeg.CenterY, DayLightOpeningArray(x).StartPoint.X, DayLightOpeningArray(x).StartPoint.Y)
                tArcAngle = GetAngle(DayLightOpeningArray(x).RadSeg.CenterX, DayLightOpeningArray(x).RadSeg.CenterY, DayLightOpeningArray(x).EndPoint.X, DayLightOpeningArray(x).EndPoint.Y)
                If tArcAngle > tStartAngle Then
                    tEndAngle = (tArcAngle - tStartAngle)
                Else
                    tEndAngle = (tStartAngle - tArcAngle)
                End If

                If tEndAngle = 0 Then tEndAngle = (Math.PI * 2)
                InRegion.AddArc(DayLightOpeningArray(x).RadSeg.CenterX, DayLightOpeningArray(x).RadSeg.CenterY, DayLightOpeningArray(x).OSRadius, CType(tStartAngle, Single), -CType(tEndAngle, Single))
                InRegion.AddLine(DayLightOpeningArray(x).StartPoint.X, DayLightOpeningArray(x).StartPoint.Y, DOSeg(x).StartPoint.X, DOSeg(x).StartPoint.Y)
                If Not oGlass Is Nothing Then
                    oGlass.DOSegments.AddRadiusSegment(DayLightOpeningArray(x).RadSeg.Radius, DayLightOpeningArray(x).RadSeg.CenterX, DayLightOpeningArray(x).RadSeg.CenterY, CType(tStartAngle, Single), -CType(tEndAngle, Single))
                End If

            Else
                'LINESEGMENT REGION
                InRegion.AddLine(DOSeg(x).StartPoint.X, DOSeg(x).StartPoint.Y, DOSeg(x).EndPoint.X, DOSeg(x).EndPoint.Y)
                ' For a line, the region is the quadrilateral between the outer and inner versions
                ' of the segment, and the inner segment is what gets recorded on oGlass.
                InRegion.AddLine(DOSeg(x).EndPoint.X, DOSeg(x).EndPoint.Y, DayLightOpeningArray(x).EndPoint.X, DayLightOpeningArray(x).EndPoint.Y)
                InRegion.AddLine(DayLightOpeningArray(x).EndPoint.X, DayLightOpeningArray(x).EndPoint.Y, DayLightOpeningArray(x).StartPoint.X, DayLightOpeningArray(x).StartPoint.Y)
                InRegion.AddLine(DayLightOpeningArray(x).StartPoint.X, DayLightOpeningArray(x).StartPoint.Y, DOSeg(x).StartPoint.X, DOSeg(x).StartPoint.Y)
                If Not oGlass Is Nothing Then
                    oGlass.DOSegments.AddLineSegment(DayLightOpeningArray(x).StartPoint.X, DayLightOpeningArray(x).StartPoint.Y, DayLightOpeningArray(x).EndPoint.X, DayLightOpeningArray(x).EndPoint.Y)
                End If
            End If
            oLayer.AddPrime(InRegion)

        Next

    End Sub


    ''' <summary>
    ''' CalcCompLengths offsets a closed outline for profile members. It measures the angle at every
    ''' joint, finds each segment's offset start and end corners and its member length, and records
    ''' the overall bounding size. oSegs is edited in place and returned; each segment's neighbours
    ''' are the ones before and after it, and the first and last segments are neighbours.
    ''' </summary>
    Private Function CalcCompLengths(ByVal oSegs() As CompSegment, ByVal CS As CompSettings) As CompSegment()
        Dim tLeg1 As Double
        Dim tLeg2 As Double
        Dim tLeg3 As Double
        Dim tAngle As Double
        Dim tStartAngle As Double
        Dim x As Integer
        Dim tLines(1) As LineSegment
        Dim xPoint As Point
        Dim tRadius(1) As RadiusSegment
        Dim tCP() As Single
        Dim tPoints(1) As Single
        Dim DWGLeft As Single
        Dim DWGTop As Single
        Dim DWGRight As Single
        Dim DWGBottom As Single
        'Change the Angles.
        For x = 0 To UBound(oSegs)
            ' -1 means no cut angle has been set yet; GetSettings tests for it to decide whether
            ' to fill the start cut or the end cut.
            oSegs(x).StartCutAngle = -1
            oSegs(x).EndCutAngle = -1
            If oSegs(x).Seg.SegmentType = 0 Then
                oSegs(x).LineSeg = DirectCast(oSegs(x).Seg, LineSegment)
            Else
                oSegs(x).RadSeg = DirectCast(oSegs(x).Seg, RadiusSegment)
                ' OSRadius = radius + HeadO + HeadT and ISRadius = radius + HeadO; with radius 5,
                ' HeadO -0.25 and no thickness, both are 4.75. Line segments never get an
                ' OSRadius, so later code uses OSRadius > 0 to tell arcs apart.
                oSegs(x).OSRadius = oSegs(x).RadSeg.Radius + CS.HeadO + CS.HeadT
                oSegs(x).ISRadius = oSegs(x).RadSeg.Radius + CS.HeadO
            End If


            Dim tempx As Integer
            ' Segment 0's previous neighbour is the last segment, which closes the loop.
            If x = 0 Then
                tempx = UBound(oSegs)
            Else
                tempx = x - 1
            End If

            ' based on the Orientations, calculate the distance between the offset segments and then
            'the angle that is necessary to be added.  This angle is for miter cuts specifically.
            Dim oComp As CompSegment = oSegs(tempx)
            If oSegs(x).Seg.SegmentType = 0 And oComp.Seg.SegmentType = 0 Then
                'We now have a Line to Line
                tLines(0) = DirectCast(oComp.Seg, LineSegment)
                tLines(1) = oSegs(x).LineSeg
                ' The law of cosines is applied to the triangle formed by the two lines, with the
                ' third side running from the previous line's start to this line's end. A left
                ' side 20 long followed by a top 10 long gives a third side of √500, a cosine of 0
                ' and a joint angle of π/2, stored as this segment's StartAngle and the previous
                ' one's EndAngle.
                tLeg1 = Math.Sqrt((tLines(0).StartX - tLines(0).EndX) ^ 2 + (tLines(0).StartY - tLines(0).EndY) ^ 2)
                tLeg2 = Math.Sqrt((tLines(1).StartX - tLines(1).EndX) ^ 2 + (tLines(1).StartY - tLines(1).EndY) ^ 2)
                tLeg3 = Math.Sqrt((tLines(0).StartX - tLines(1).EndX) ^ 2 + (tLines(0).StartY - tLines(1).EndY) ^ 2)
                'Law of Cosines

                tAngle = Math.Acos(((tLeg1 ^ 2) + (tLeg2 ^ 2) - (tLeg3 ^ 2)) / (2 * tLeg1 * tLeg2))
                oSegs(x).StartAngle = tAngle
                oSegs(tempx).EndAngle = tAngle
            ElseIf (oSegs(x).Seg.SegmentType = 0) Or (oComp.Seg.SegmentType = 0) Then
                'We have a Line to Radius
                If oSegs(x).Seg.SegmentType = 1 Then
                    ' For a line next to an arc, the triangle uses the line and the arc's centre.
                    ' The result is turned into the angle against the arc by adding it to or
                    ' subtracting it from π/2, depending on whether the centre-to-line direction
                    ' is past π/2.
                    tRadius(0) = DirectCast(oSegs(x).Seg, RadiusSegment)
                    tLines(0) = DirectCast(oComp.Seg, LineSegment)
                Else
                    tRadius(0) = DirectCast(oComp.Seg, RadiusSegment)
                    tLines(0) = DirectCast(oSegs(x).Seg, LineSegment)
                End If
                tLeg1 = Math.Sqrt((tLines(0).StartX - tLines(0).EndX) ^ 2 + (tLines(0).StartY - tLines(0).EndY) ^ 2)
                If oSegs(x).Seg.SegmentType = 1 Then
                    tLeg2 = Math.Sqrt((tRadius(0).CenterX - tLines(0).EndX) ^ 2 + (tRadius(0).CenterY - tLines(0).EndY) ^ 2)
                    tLeg3 = Math.Sqrt((tRadius(0).CenterX - tLines(0).StartX) ^ 2 + (tRadius(0).CenterY - tLines(0).StartY) ^ 2)
                    tAngle = Math.Acos(((tLeg1 ^ 2) + (tLeg2 ^ 2) - (tLeg3 ^ 2)) / (2 * tLeg1 * tLeg2))
                    tStartAngle = GetAngle(tRadius(0).CenterX, tRadius(0).CenterY, tLines(0).EndX, tLines(0).EndY)
                    'Refigure the Arc Angle if It is greater than 90..'
                    If tStartAngle > (Math.PI / 2) Then
                        tAngle = (Math.PI / 2) + tAngle
                    Else
                        tAngle = ((Math.PI / 2) - tAngle)
                    End If
                Else
                    tLeg2 = Math.Sqrt((tRadius(0).CenterX - tLines(0).StartX) ^ 2 + (tRadius(0).CenterY - tLines(0).StartY) ^ 2)
                    tLeg3 = Math.Sqrt((tRadius(0).CenterX - tLines(0).EndX) ^ 2 + (tRadius(0).CenterY - tLines(0).EndY) ^ 2)
                    tAngle = Math.Acos(((tLeg1 ^ 2) + (tLeg2 ^ 2) - (tLeg3 ^ 2)) / (2 * tLeg1 * tLeg2))
                    tStartAngle = GetAngle(tRadius(0).CenterX, tRadius(0).CenterY, tLines(0).StartX, tLines(0).StartY)
                    'Refigure the Arc Angle if It is greater than 90..'
                    If tStartAngle > (Math.PI / 2) Then
                        tAngle = (Math.PI / 2) - tAngle
                    Else
                        tAngle = ((Math.PI / 2) + tAngle)
                    End If

                End If
                oSegs(x).StartAngle = tAngle
                oSegs(tempx).EndAngle = tAngle

            End If
        Next

        'Now that the Angles have been set'''
        'Calculate Lengths.

        For x = 0 To UBound(oSegs)
            ' The second pass finds each segment's start corner, where its offset meets the
            ' previous segment's offset, and its end corner, where it meets the next one's.
            Dim oSeg As CompSegment = oSegs(x)
            Dim pSeg As CompSegment
            If x = 0 Then
                pSeg = oSegs(UBound(oSegs))
            Else
                pSeg = oSegs(x - 1)
            End If
            ' GetSettings takes these local copies ByRef. Cut angles it writes to oSeg are kept
            ' when oSeg is stored back below, while those written to pSeg are lost.
            tPoints = GetSettings(oSeg, pSeg, CS, False)
            ' The offsets come back in the order oSeg, pSeg, so they are swapped to match
            ' GetConnectionLoc's argument order. In the prefit example the top edge's start
            ' becomes (0.25, 19.75).
            tCP = GetConnectionLoc(pSeg, oSeg, tPoints(1), tPoints(0))
            xPoint = New Point
            xPoint.X = tCP(0)
            xPoint.Y = tCP(1)
            oSeg.StartPoint = xPoint
            If x = UBound(oSegs) Then
                pSeg = oSegs(0)
            Else
                pSeg = oSegs(x + 1)
            End If
            tPoints = GetSettings(oSeg, pSeg, CS, True)
            tCP = GetConnectionLoc(oSeg, pSeg, tPoints(0), tPoints(1))
            xPoint = New Point
            xPoint.X = tCP(0)
            xPoint.Y = tCP(1)
            oSeg.EndPoint = xPoint
            If oSeg.Seg.SegmentType = 0 Then
                ' A line's member length is the corner-to-corner distance projected onto the
                ' original direction: 9.5 for the 10-long top inset by 0.25 at each end.
                tStartAngle = GetAngle(oSeg.LineSeg)
                tLeg1 = Math.Sqrt((oSeg.EndPoint.X - oSeg.StartPoint.X) ^ 2 + (oSeg.EndPoint.Y - oSeg.StartPoint.Y) ^ 2)
                tAngle = Math.Abs(GetAngle(oSeg.StartPoint.X, oSeg.StartPoint.Y, oSeg.EndPoint.X, oSeg.EndPoint.Y) - tStartAngle)
                oSeg.CompLength = (tLeg1 * Math.Cos(tAngle))
            Else
                ' An arc's length is 2R * asin(c / 2R) for chord c and offset radius R; the chord
                ' is capped at 2R so Asin stays defined. A chord of 10 on radius 5 gives 5π, about
                ' 15.71.
                tLeg1 = Math.Sqrt((oSeg.EndPoint.X - oSeg.StartPoint.X) ^ 2 + (oSeg.EndPoint.Y - oSeg.StartPoint.Y) ^ 2)
                If tLeg1 / 2 > oSeg.OSRadius Then
                    tLeg1 = (oSeg.OSRadius * 2)
                End If
                oSeg.CompLength = (oSeg.OSRadius * 2 * Math.Asin(tLeg1 / 2 / oSeg.OSRadius))
                'Depending on the Orientation Settings
                oSeg.RadiusBox = GetArcWidthHeight(oSeg.RadSeg.CenterX, oSeg.RadSeg.CenterY, oSeg.OSRadius, oSeg.RadSeg.StartAngle, oSeg.RadSeg.EndAngle)
            End If
            oSegs(x) = oSeg
        Next

        'Quick Check for Legs of angles..before full calc'
        For x = 0 To UBound(oSegs)
            ' A Head line that is vertical within 0.03125 becomes LeftSide when it runs upward and
            ' RightSide otherwise. This runs after the corners are found, so only later calls on
            ' the same array, such as the next prefit pass, see the new orientation.
            If oSegs(x).Seg.SegmentType = 0 Then

                If oSegs(x).Orientation = Orientation.Head Then
                    If oSegs(x).LineSeg.StartX + 0.03125F > oSegs(x).LineSeg.EndX And oSegs(x).LineSeg.StartX - 0.03125F < oSegs(x).LineSeg.EndX Then
                        If oSegs(x).LineSeg.StartY < oSegs(x).LineSeg.EndY Then
                            oSegs(x).Orientation = Orientation.LeftSide
                        Else
                            oSegs(x).Orientation = Orientation.RightSide
                        End If
                    End If
                End If
            End If
        Next
        For x = 0 To UBound(oSegs)

            Dim startx As Single
            Dim starty As Single
            Dim endx As Single
            Dim endy As Single

            ' For the bounding box, arcs contribute their RadiusBox corners and lines their end
            ' points; DWGTop collects the smallest Y and DWGBottom the largest.
            If oSegs(x).OSRadius > 0 Then
                startx = oSegs(x).RadiusBox.StartPoint.X
                starty = oSegs(x).RadiusBox.StartPoint.Y
                endx = oSegs(x).RadiusBox.EndPoint.X
                endy = oSegs(x).RadiusBox.EndPoint.Y
            Else
                startx = oSegs(x).StartPoint.X
                starty = oSegs(x).StartPoint.Y
                endx = oSegs(x).EndPoint.X
                endy = oSegs(x).EndPoint.Y
            End If

            If x = 0 Then
                DWGLeft = startx
                DWGTop = starty
                DWGRight = endx
                DWGBottom = endy
            End If
            If DWGLeft > startx Then DWGLeft = startx
            If DWGLeft > endx Then DWGLeft = endx
            If DWGBottom < starty Then DWGBottom = starty
            If DWGBottom < endy Then DWGBottom = endy
            If DWGRight < startx Then DWGRight = startx
            If DWGRight < endx Then DWGRight = endx
            If DWGTop > starty Then DWGTop = starty
            If DWGTop > endy Then DWGTop = endy
        Next
        ' The overall width and height are stored on element 0 only.
        oSegs(0).OAWidth = DWGRight - DWGLeft
        oSegs(0).OAHeight = DWGBottom - DWGTop
        Return oSegs
    End Function
    ''' <summary>
    ''' Finds the box of an arc from its start angle and sweep in radians, by checking which axis
    ''' directions the arc passes. Example: centre (0, 0), radius 5, start 0 and sweep π give
    ''' StartPoint (-5, 0) and EndPoint (5, 5).
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox

        Dim tStartAngle As Double
        Dim tEndAngle As Double
        Dim tStartX As Double
        Dim tStartY As Double
        Dim tEndX As Double
        Dim tEndY As Double
        Dim tAngle As Double
        Dim xPoint As Point
        Dim oRadBox As RadiusBox

        ' Returns the proper Starting and Ending Points for a Given Arc.  Taking the
        ' Highest Left Corner as the Starting Point, and lowest right hand corner as the ending point.
        tStartAngle = StartAngle
        tEndAngle = StartAngle + ArcAngle
        ' A negative start gets 2π added and an end past 2π wraps back, so after this an end
        ' smaller than the start means the arc crosses angle 0.
        If tStartAngle < 0 Then
            tStartAngle = (2 * Math.PI) + tStartAngle

        End If
        If tEndAngle > (2 * Math.PI) Then
            tEndAngle = tEndAngle - (2 * Math.PI)
        End If

        ' Left edge: if the arc passes π the edge is at centre - R; otherwise it comes from the
        ' endpoint angularly nearest π, at centre - R * cos(distance to π).
        If tStartAngle <= Math.PI And tEndAngle >= Math.PI Then
            tStartX = CenterX - Radius
        Else
            Dim tempSangleref As Double
            Dim tempNangleref As Double

            tempSangleref = Math.Abs(Math.PI - tStartAngle)
            tempNangleref = Math.Abs(Math.PI - tEndAngle)
            If tempSangleref < tempNangleref Then
                tAngle = tempSangleref
            Else
                tAngle = tempNangleref
            End If
            tStartX = CenterX - (Radius * Math.Cos(tAngle))
        End If

        ' Right edge: an arc crossing angle 0 reaches centre + R; otherwise the endpoint nearest 0
        ' or 2π sets it.
        If tStartAngle >= tEndAngle Then
            tEndX = CenterX + Radius
        Else
            Dim tempEangleref As Double
            Dim tempNangleref As Double
            If tStartAngle > Math.PI Then
                tempEangleref = ((2 * Math.PI) - tStartAngle)
            Else
                tempEangleref = tStartAngle
            End If
            If tEndAngle > Math.PI Then
                tempNangleref = ((2 * Math.PI) - tEndAngle)
            Else
                tempNangleref = tEndAngle
            End If
            If tempEangleref < tempNangleref Then
                tAngle = tempEangleref
            Else
                tAngle = tempNangleref
            End If
            tEndX = CenterX + (Radius * Math.Cos(tAngle))
        End If

        ' Lowest Y: an arc passing 3π/2 reaches centre - R; otherwise the nearer endpoint's offset
        ' is used, which gives y 0 in the example.
        If tStartAngle <= (3 * Math.PI / 2) And (tEndAngle > (3 * Math.PI / 2) Or tEndAngle < tStartAngle) Then
            tStartY = CenterY - Radius
        Else
            Dim tempEangleref As Double
            Dim tempNangleref As Double

            If tStartAngle < (Math.PI / 2) Then
                tempEangleref = (Math.PI / 2) + tStartAngle
            ElseIf tStartAngle > (3 * Math.PI / 2) Then
                tempEangleref = (tStartAngle - (3 * Math.PI / 2))
            Else
                tempEangleref = ((2 * Math.PI) - (tStartAngle - (Math.PI / 2)))
            End If
            If tEndAngle < (Math.PI / 2) Then
                tempNangleref = (Math.PI / 2) + tEndAngle
            ElseIf tEndAngle > (3 * Math.PI / 2) Then
                tempNangleref = (tEndAngle - (3 * Math.PI / 2))
            Else
                tempNangleref = (3 * Math.PI / 2) - tEndAngle
            End If
            If tempEangleref < tempNangleref Then
                tAngle = tempEangleref
            Else
                tAngle = tempNangleref
            End If
            tStartY = CenterY - (Radius * Math.Cos(tAngle))
        End If

        ' Highest Y: an arc passing π/2 reaches centre + R, which gives 5 in the example.
        If (tStartAngle <= (Math.PI / 2) Or (tStartAngle > tEndAngle)) And tEndAngle >= (Math.PI / 2) Then
            tEndY = CenterY + (Radius)
        Else
            Dim tempEangleref As Double
            Dim tempNangleref As Double

            If tStartAngle <= (Math.PI / 2) Then
                tempEangleref = (Math.PI / 2) - tStartAngle
            ElseIf tStartAngle >= (3 * Math.PI / 2) Then
                tempEangleref = (5 * Math.PI / 2) - tStartAngle
            Else
                tempEangleref = (tStartAngle - (Math.PI / 2))
            End If
            If tEndAngle <= (Math.PI / 2) Then
                tempNangleref = (Math.PI / 2) - tEndAngle
            ElseIf tEndAngle >= (3 * Math.PI / 2) Then
                tempNangleref = (5 * Math.PI / 2) - tEndAngle
            Else
                tempNangleref = (tEndAngle - (Math.PI / 2))
            End If
            If tempEangleref < tempNangleref Then
                tAngle = tempEangleref
            Else
                tAngle = tempNangleref
            End If
            tEndY = CenterY + (Radius * Math.Cos(tAngle))
        End If

        xPoint = New Point
        xPoint.X = CType(tStartX, Single)
        xPoint.Y = CType(tStartY, Single)
        oRadBox.StartPoint = xPoint
        xPoint = New Point
        xPoint.X = CType(tEndX, Single)
        xPoint.Y = CType(tEndY, Single)
        oRadBox.EndPoint = xPoint
        Return oRadBox
    End Function
    ''' <summary>
    ''' GetSettings returns two offsets, element 0 for oCompSeg1 and element 1 for oCompSeg2. They
    ''' are chosen from the orientations of the two members, the joint angle, and the construction
    ''' type CSettings sets for that kind of joint. Each is the base offset or the base plus the
    ''' member thickness, depending on which member runs through. It also writes a start or end cut
    ''' angle into the ByRef segments.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        Dim tfcoc As ConstructionType
        Dim tAngle As Double
        Dim cCx As Double
        Dim cCy As Double
        Dim tLeg1 As Double
        Dim oPntHld(1) As Single
        ' When a line is involved, the joint angle is oCompSeg1.StartAngle if its line start (or
        ' arc end) lies within 0.03125 of oCompSeg2's line end (or arc start), and its EndAngle
        ' otherwise. Two arcs leave tAngle at 0.
        If oCompSeg1.Seg.SegmentType = 0 Or oCompSeg2.Seg.SegmentType = 0 Then
            Dim xcoor As Double
            Dim ycoor As Double
            If oCompSeg1.Seg.SegmentType = 0 Then
                xcoor = oCompSeg1.LineSeg.StartX
                ycoor = oCompSeg1.LineSeg.StartY
            Else
                tAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                xcoor = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Math.Cos(tAngle)
                ycoor = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Math.Sin(tAngle)

            End If
            If oCompSeg2.Seg.SegmentType = 0 Then
                cCx = oCompSeg2.LineSeg.EndX
                cCy = oCompSeg2.LineSeg.EndY
            Else
                tAngle = oCompSeg2.RadSeg.StartAngle
                cCx = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Math.Cos(tAngle)
                cCy = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Math.Sin(tAngle)
            End If
            If xcoor + 0.03125 > cCx And xcoor - 0.03125 < cCx And ycoor + 0.03125 > cCy And ycoor - 0.03125 < cCy Then
                'Using Start Angle
                tAngle = oCompSeg1.StartAngle
            Else
                tAngle = oCompSeg1.EndAngle
            End If
        End If
        'Need to Determine whether Common has a START Angle Cut or a End Angle Cut'
        Select Case oCompSeg1.Orientation
            Case Orientation.None
                'We Have a Polygon
                tfcoc = ConstructionType.Miter
                oPntHld(0) = CSettings.SillO
                oPntHld(1) = CSettings.SillO
            Case Orientation.Sill
                'We Have a sill.
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill

                    Case Orientation.LeftSide, Orientation.RightSide
                        'We Have a Side
                        If tAngle + 0.03125 > (Math.PI / 2) And tAngle - 0.03125 < (Math.PI / 2) Then
                            'We have a Rectangle
                            tfcoc = CSettings.RectSill
                            oPntHld(0) = CSettings.SillO
                            Select Case tfcoc
                                Case ConstructionType.LapSideThrough
                                    oPntHld(1) = CSettings.SideO
                                Case ConstructionType.Miter, ConstructionType.LapSillThrough
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        ElseIf tAngle > (Math.PI / 2) Then
                            'We Have a Paralellogram
                            tfcoc = CSettings.PolyParaSill
                            Select Case tfcoc
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SillO
                                    oPntHld(1) = CSettings.SideO
                                Case ConstructionType.LapSillThrough
                                    oPntHld(0) = CSettings.SillO
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SillO + CSettings.SillT
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        Else
                            'We have a Trapazoid
                            tfcoc = CSettings.PolyPointSill
                            Select Case tfcoc
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SillO + CSettings.SillT
                                    oPntHld(1) = CSettings.SideO
                                Case ConstructionType.LapSillThrough
                                    oPntHld(0) = CSettings.SillO + CSettings.SillT
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SillO + CSettings.SillT
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                            End Select
                        End If
                    Case Orientation.LeftStepHead
                    Case Orientation.RightStepHead
                    Case Orientation.Head
                        'Figure out the RADIUS or the Polygon First.
                        If oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0 Then
                            tfcoc = CSettings.PolyPointSill
                        Else
                            tfcoc = CSettings.RadEyeSill
                        End If
                        Select Case tfcoc
                            Case ConstructionType.LapHeadThrough
                                oPntHld(0) = CSettings.SillO + CSettings.SillT
                                oPntHld(1) = CSettings.HeadO
                            Case ConstructionType.LapSillThrough
                                oPntHld(0) = CSettings.SillO + CSettings.SillT
                                oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                            Case ConstructionType.Miter
                                oPntHld(0) = CSettings.SillO + CSettings.SillT
                                oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                        End Select
                End Select
            Case Orientation.LeftSide, Orientation.RightSide
                'Side to Angle
                Select Case oCompSeg2.Orientation

                    Case Orientation.Sill

                        If tAngle + 0.03125 > (Math.PI / 2) And tAngle - 0.03125 < (Math.PI / 2) Then
                            'We have a Rectangle
                            tfcoc = CSettings.RectSill
                            Select Case tfcoc
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SideO
                                    oPntHld(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        ElseIf tAngle > (Math.PI / 2) Then
                            'We Have a Paralellogram

                            tfcoc = CSettings.PolyParaSill
                            Select Case tfcoc
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SideO
                                    oPntHld(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    oPntHld(0) = CSettings.SideO
                                    oPntHld(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        Else
                            tfcoc = CSettings.PolyPointSill
                            Select Case tfcoc
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        End If

                    Case Orientation.LeftSide, Orientation.RightSide
                    Case Orientation.LeftStepHead
                        'Stepped Head
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            'Large Miter Cut.  Except Does not connect in the middle.
                            tfcoc = ConstructionType.Miter
                            oPntHld(0) = CSettings.SideO
                            oPntHld(1) = CSettings.HeadO
                        Else
                            tfcoc = CSettings.RectHead
                            Select Case tfcoc
                                Case ConstructionType.LapHeadThrough
                                    oPntHld(0) = CSettings.SideO
                                    oPntHld(1) = CSettings.HeadO
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.HeadO
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        End If

                    Case Orientation.RightStepHead
                        'Stepped Head
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            'Large Miter Cut. Except does not connect in the middle.
                            tfcoc = CSettings.RectHead
                            Select Case tfcoc
                                Case ConstructionType.LapHeadThrough
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.HeadO

                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.LapSillThrough
                            End Select
                        Else
                            tfcoc = ConstructionType.Miter
                            oPntHld(0) = CSettings.SideO
                            oPntHld(1) = CSettings.HeadO
                        End If
                    Case Orientation.Head
                        'First see if the Head is horizontal to the Side
                        If tAngle + 0.03125 > (Math.PI / 2) And tAngle - 0.03125 < (Math.PI / 2) And oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0 Then
                            tfcoc = CSettings.RectHead
                            Select Case tfcoc
                                Case ConstructionType.LapHeadThrough
                                    oPntHld(0) = CSettings.SideO
                                    oPntHld(1) = CSettings.HeadO
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.SideO
                                    oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.LapSillThrough
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.SideO + CSettings.SideT
                                    oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                            End Select

                        Else
                            'Now determine whether We are to the left or right of a 90 degree angle.
                            If tAngle > (Math.PI / 2) Then
                                'LEFT SIDE
                                'Decide which Option
                                If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                                    tfcoc = CSettings.RadExtEyeSide
                                Else
                                    tfcoc = CSettings.PolyTrapSSide
                                End If
                                If (oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1) And tAngle + 0.03125 > Math.PI And tAngle - 0.03125 < Math.PI Then
                                    tfcoc = ConstructionType.Miter
                                    oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                    oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    Select Case tfcoc
                                        Case ConstructionType.LapHeadThrough
                                            oPntHld(0) = CSettings.SideO
                                            oPntHld(1) = CSettings.HeadO

                                        Case ConstructionType.LapSideThrough
                                            oPntHld(0) = CSettings.SideO
                                            oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            oPntHld(0) = CSettings.SideO + CSettings.SideT
                                            oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            Else
                                'RIGHT SIDE
                                'Decide which Option
                                If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                                    tfcoc = CSettings.RadQEyeTSide
                                Else
                                    tfcoc = CSettings.PolyTrapTSide
                                End If
                                Select Case tfcoc
                                    Case ConstructionType.LapHeadThrough
                                        oPntHld(0) = CSettings.SideO + CSettings.SideT
                                        oPntHld(1) = CSettings.HeadO

                                    Case ConstructionType.LapSideThrough
                                        oPntHld(0) = CSettings.SideO + CSettings.SideT
                                        oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        oPntHld(0) = CSettings.SideO + CSettings.SideT
                                        oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        End If
                End Select
            Case Orientation.Head
                'We have a Head.
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                        'Lap Options
                        If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                            tfcoc = CSettings.RadEyeSill
                        ElseIf (tAngle + 0.03125 > (Math.PI / 2) And tAngle - 0.03125 < (Math.PI / 2)) Then
                            tfcoc = CSettings.RectSill
                        Else
                            tfcoc = CSettings.PolyPointSill
                        End If
                        Select Case tfcoc
                            Case ConstructionType.LapHeadThrough
                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                oPntHld(1) = CSettings.SillO + CSettings.SillT
                            Case ConstructionType.LapSideThrough
                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                oPntHld(1) = CSettings.SillO + CSettings.SillT
                            Case ConstructionType.LapSillThrough
                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                oPntHld(1) = CSettings.SillO
                            Case ConstructionType.Miter
                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                oPntHld(1) = CSettings.SillO + CSettings.SillT
                        End Select

                    Case Orientation.LeftSide, Orientation.RightSide
                        'check for Miter
                        If tAngle + 0.03125 > (Math.PI / 2) And tAngle - 0.03125 < (Math.PI / 2) And oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0 Then
                            tfcoc = CSettings.RectHead
                            Select Case tfcoc
                                Case ConstructionType.LapHeadThrough
                                    oPntHld(0) = CSettings.HeadO
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.HeadO
                                    oPntHld(1) = CSettings.SideO
                                Case ConstructionType.LapSillThrough
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                            End Select
                        Else
                            'Now determine whether We are to the left or right of a 90 degree angle.
                            If tAngle > (Math.PI / 2) Then
                                'LEFT SIDE
                                'Decide which Option
                                If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                                    tfcoc = CSettings.RadExtEyeSide
                                Else
                                    tfcoc = CSettings.PolyTrapSSide
                                End If
                                If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                                    Select Case tfcoc
                                        Case ConstructionType.LapHeadThrough
                                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                            oPntHld(1) = CSettings.SideO + CSettings.SideT
                                        Case ConstructionType.LapSideThrough
                                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                            oPntHld(1) = CSettings.SideO
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                            oPntHld(1) = CSettings.SideO + CSettings.SideT
                                    End Select
                                    'Now deal with the Miter Cuts and Straight Cuts
                                    If tAngle = Math.PI Then
                                        '<---That is Straight Cut...Miter Disregards
                                        tfcoc = ConstructionType.Miter
                                        oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                        oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                    End If

                                Else
                                    Select Case tfcoc
                                        Case ConstructionType.LapHeadThrough
                                            oPntHld(0) = CSettings.HeadO
                                            oPntHld(1) = CSettings.SideO + CSettings.SideT

                                        Case ConstructionType.LapSideThrough
                                            oPntHld(0) = CSettings.HeadO
                                            oPntHld(1) = CSettings.SideO

                                        Case ConstructionType.LapSillThrough

                                        Case ConstructionType.Miter
                                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                            oPntHld(1) = CSettings.SideO + CSettings.SideT
                                    End Select
                                End If
                            Else
                                'RIGHT SIDE
                                'Decide which Option
                                If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                                    tfcoc = CSettings.RadQEyeTSide
                                Else
                                    tfcoc = CSettings.PolyTrapTSide
                                End If
                                Select Case tfcoc
                                    Case ConstructionType.LapHeadThrough
                                        oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                        oPntHld(1) = CSettings.SideO + CSettings.SideT
                                    Case ConstructionType.LapSideThrough
                                        oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                        oPntHld(1) = CSettings.SideO
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                        oPntHld(1) = CSettings.SideO + CSettings.SideT
                                End Select
                            End If
                        End If
                    Case Orientation.LeftStepHead
                        'Fix Either side comes to a stile.
                        tfcoc = ConstructionType.Miter
                        If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                            oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            oPntHld(0) = CSettings.HeadO
                            oPntHld(1) = CSettings.HeadO
                        End If

                    Case Orientation.RightStepHead
                        'Fix Either Side comes to a stile.
                        tfcoc = ConstructionType.Miter
                        If oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                            oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            oPntHld(0) = CSettings.HeadO
                            oPntHld(1) = CSettings.HeadO
                        End If

                    Case Orientation.Head
                        'Problem if ClipHead or Radius less than 90 and Peak..
                        If oCompSeg1.Seg.SegmentType = 1 And oCompSeg2.Seg.SegmentType = 1 Then
                            If oCompSeg1.RadSeg.StartAngle = (oCompSeg2.RadSeg.StartAngle) + oCompSeg2.RadSeg.EndAngle Or oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then
                                'Check to see if this is a Semi Circle
                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                tfcoc = CSettings.RadGothicHead
                                Select Case tfcoc
                                    Case ConstructionType.LapHeadThrough

                                        If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                            oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                        Else

                                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                            oPntHld(1) = CSettings.HeadO
                                        End If
                                    Case ConstructionType.Miter
                                        oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                        oPntHld(1) = CSettings.HeadO + CSettings.HeadT

                                End Select

                            End If
                        ElseIf oCompSeg1.Seg.SegmentType = 1 Or oCompSeg2.Seg.SegmentType = 1 Then
                            'Fix Circle Cuts to Line segs..
                            oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                            oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            If oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                'Something is Straight.  Therefore Straight Cut
                                tfcoc = CSettings.PolyClipHead
                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                tfcoc = CSettings.PolyPointHead
                                Select Case tfcoc
                                    Case ConstructionType.LapHeadThrough
                                        'This is where we ENSURE that the peak is inside the back MT
                                        If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                            If oCompSeg1.EndAngle >= Math.PI / 2 Then
                                                oPntHld(0) = CSettings.HeadO
                                                oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                                oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                            End If
                                        Else
                                            If oCompSeg1.StartAngle >= Math.PI / 2 Then
                                                oPntHld(0) = CSettings.HeadO
                                                oPntHld(1) = CSettings.HeadO
                                            Else
                                                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                                oPntHld(1) = CSettings.HeadO
                                            End If
                                        End If
                                    Case ConstructionType.LapSideThrough

                                    Case ConstructionType.LapSillThrough

                                    Case ConstructionType.Miter
                                        oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                        oPntHld(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        End If
                End Select

            Case Orientation.LeftStepHead
                'This is a left StepHead
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                        'Rather thrown out...should not come to a sill
                    Case Orientation.LeftSide
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            tfcoc = CSettings.RectHead
                            Select Case tfcoc
                                Case ConstructionType.LapHeadThrough
                                    oPntHld(0) = CSettings.HeadO
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                    oPntHld(1) = CSettings.SideO
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSillThrough
                            End Select
                        Else
                            tfcoc = ConstructionType.Miter
                            oPntHld(0) = CSettings.HeadO
                            oPntHld(1) = CSettings.SideO
                        End If
                    Case Orientation.RightSide
                        'Throw Out
                    Case Orientation.LeftStepHead
                        'Throw Out
                    Case Orientation.RightStepHead
                        'Throw Out
                    Case Orientation.Head
                        tfcoc = ConstructionType.Miter
                        oPntHld(0) = CSettings.HeadO
                        oPntHld(1) = CSettings.HeadO
                End Select
            Case Orientation.RightStepHead
                Select Case oCompSeg2.Orientation
                    Case Orientation.Sill
                        'Throw Out
                    Case Orientation.LeftSide
                        'Throw Out
                    Case Orientation.RightSide
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            tfcoc = ConstructionType.Miter
                            oPntHld(0) = CSettings.HeadO
                            oPntHld(1) = CSettings.SideO
                        Else
                            tfcoc = CSettings.RectHead
                            Select Case tfcoc
                                Case ConstructionType.LapHeadThrough
                                    oPntHld(0) = CSettings.HeadO
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSideThrough
                                    oPntHld(0) = CSettings.HeadO
                                    oPntHld(1) = CSettings.SideO
                                Case ConstructionType.Miter
                                    oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                                    oPntHld(1) = CSettings.SideO + CSettings.SideT
                            End Select
                        End If
                    Case Orientation.LeftStepHead
                        'Throw Out
                    Case Orientation.RightStepHead
                        'Throw Out
                    Case Orientation.Head
                        tfcoc = ConstructionType.Miter
                        oPntHld(0) = CSettings.HeadO
                        oPntHld(1) = CSettings.HeadO
                End Select
            Case Orientation.OctagonHead
                tfcoc = ConstructionType.Miter
                oPntHld(0) = CSettings.HeadO + CSettings.HeadT
                oPntHld(1) = CSettings.HeadO + CSettings.HeadT

        End Select
        'Fix where the Cut comes into the Swing Stile'

        If oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0 Then
            If tfcoc = ConstructionType.Miter Then
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = (Math.PI / 2) - (tAngle / 2)
                    oCompSeg2.EndCutAngle = (Math.PI / 2) - (tAngle / 2)
                Else
                    oCompSeg2.StartCutAngle = (Math.PI / 2) - (tAngle / 2)
                    oCompSeg1.EndCutAngle = (Math.PI / 2) - (tAngle / 2)
                End If

            Else
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = Math.Abs(tAngle - (Math.PI / 2))
                    oCompSeg2.EndCutAngle = Math.Abs(tAngle - (Math.PI / 2))
                Else
                    oCompSeg2.StartCutAngle = Math.Abs(tAngle - (Math.PI / 2))
                    oCompSeg1.EndCutAngle = Math.Abs(tAngle - (Math.PI / 2))

                End If
            End If
        ElseIf oCompSeg1.Seg.SegmentType = 1 And oCompSeg2.Seg.SegmentType = 1 Then

            'No Ends
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = 0
            Else
                oCompSeg1.StartCutAngle = 0
            End If
        Else
            'Radius to Line or Line to Radius
            Dim tSeg1 As CompSegment
            Dim tSeg2 As CompSegment
            Dim Offset As Integer = 1

            Dim tOff(1) As Single
            Dim CHLs(1) As Single
            Dim xLine As LineSegment
            Dim xRadius As RadiusSegment
            If oCompSeg1.Seg.SegmentType = 0 Then
                tSeg1 = oCompSeg1
                tSeg2 = oCompSeg2
                If oCompSeg1First = False Then
                    tSeg1.Seg = New LineSegment(tSeg1.LineSeg.EndX, tSeg1.LineSeg.EndY, tSeg1.LineSeg.StartX, tSeg1.LineSeg.StartY)
                    tSeg1.LineSeg = DirectCast(tSeg1.Seg, LineSegment)
                    Offset = -1
                End If
            Else
                'Radius to Line
                tSeg2 = oCompSeg1
                tSeg1 = oCompSeg2
                If oCompSeg1First = True Then
                    tSeg1.Seg = New LineSegment(tSeg1.LineSeg.EndX, tSeg1.LineSeg.EndY, tSeg1.LineSeg.StartX, tSeg1.LineSeg.StartY)
                    tSeg1.LineSeg = DirectCast(tSeg1.Seg, LineSegment)
                    Offset = -1
                End If

            End If
            xLine = tSeg1.LineSeg
            xRadius = tSeg2.RadSeg
            '' Set the First Connection Point.
            Select Case tSeg1.Orientation

                Case Orientation.LeftSide, Orientation.Head, Orientation.RightSide
                    Select Case tfcoc
                        Case ConstructionType.LapHeadThrough
                            CHLs = GetConnectionLoc(tSeg1, tSeg2, Offset * CSettings.SideO, CSettings.HeadO)
                            tOff = GetConnectionLoc(tSeg1, tSeg2, Offset * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)

                        Case ConstructionType.LapSideThrough
                            CHLs = GetConnectionLoc(tSeg1, tSeg2, Offset * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                            tOff = GetConnectionLoc(tSeg1, tSeg2, Offset * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.LapSillThrough
                        Case ConstructionType.Miter
                            'Check for Contra Step Head
                            If tAngle = Math.PI Then
                                CHLs(0) = 0
                                CHLs(1) = 0
                                tOff(0) = CSettings.SideT
                                tOff(1) = 0
                            Else
                                CHLs = GetConnectionLoc(tSeg1, tSeg2, Offset * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                tOff = GetConnectionLoc(tSeg1, tSeg2, Offset * CSettings.SideO, CSettings.HeadO)
                            End If
                    End Select
                Case Orientation.LeftStepHead, Orientation.RightStepHead
                    CHLs = GetConnectionLoc(tSeg1, tSeg2, Offset * CSettings.HeadO, CSettings.HeadO)
                    tOff = GetConnectionLoc(tSeg1, tSeg2, Offset * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                Case Orientation.Sill
                    Select Case tfcoc
                        Case ConstructionType.LapHeadThrough
                            CHLs = GetConnectionLoc(tSeg1, tSeg2, Offset * CSettings.SillO, CSettings.HeadO)
                            tOff = GetConnectionLoc(tSeg1, tSeg2, Offset * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                        Case ConstructionType.LapSillThrough
                            CHLs = GetConnectionLoc(tSeg1, tSeg2, Offset * CSettings.SillO, CSettings.HeadO + CSettings.HeadT)
                            tOff = GetConnectionLoc(tSeg1, tSeg2, Offset * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            'Contra Sill Cut...Rather than surround.'
                            CHLs = GetConnectionLoc(tSeg1, tSeg2, Offset * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                            tOff = GetConnectionLoc(tSeg1, tSeg2, Offset * CSettings.SillO, CSettings.HeadO)
                    End Select
            End Select

            'Now Need to Factor Distance and Angle.

            'Get Distance'
            tLeg1 = Math.Sqrt((CHLs(0) - tOff(0)) ^ 2 + (CHLs(1) - tOff(1)) ^ 2)
            If tLeg1 > 0 Then
                Select Case tSeg1.Orientation

                    Case Orientation.Head, Orientation.LeftStepHead, Orientation.RightStepHead

                        tAngle = Math.Acos(CSettings.HeadT / tLeg1)
                    Case Orientation.LeftSide, Orientation.RightSide

                        tAngle = Math.Acos(CSettings.SideT / tLeg1)
                    Case Orientation.Sill
                        tAngle = Math.Acos(CSettings.SillT / tLeg1)

                End Select
            Else
                tAngle = 0
            End If
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = tAngle
            Else
                oCompSeg1.StartCutAngle = tAngle

            End If

        End If

        Return oPntHld
    End Function
    Private Function GetConnectionLoc(ByVal oCompSeg1 As CompSegment, ByVal oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Single()

        Dim oLine As LineSegment
        Dim oLines(1) As LineSegment
        Dim oRadius(1) As RadiusSegment
        Dim oSegment(1) As ISegment
        Dim oReturnVals(1) As Single

        If oCompSeg1.Seg.SegmentType = 0 Then
            If oCompSeg1.LineSeg Is Nothing Then
                oCompSeg1.LineSeg = DirectCast(oCompSeg1.Seg, LineSegment)
            End If
        ElseIf oCompSeg1.Seg.SegmentType = 1 Then
            If oCompSeg1.RadSeg Is Nothing Then
                oCompSeg1.RadSeg = DirectCast(oCompSeg1.Seg, RadiusSegment)
            End If
        End If
        If oCompSeg2.Seg.SegmentType = 0 Then
            If oCompSeg2.LineSeg Is Nothing Then
                oCompSeg2.LineSeg = DirectCast(oCompSeg2.Seg, LineSegment)
            End If
        ElseIf oCompSeg2.Seg.SegmentType = 1 Then
            If oCompSeg2.RadSeg Is Nothing Then
                oCompSeg2.RadSeg = DirectCast(oCompSeg2.Seg, RadiusSegment)
            End If
        End If


        'Create a offset Segment and factor.
        If oCompSeg1.Seg.SegmentType = 0 Then
            oLines(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            oSegment(0) = New LineSegment(oLines(0).StartX, oLines(0).StartY, oLines(0).EndX, oLines(0).EndY)
        Else
            oRadius(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            oSegment(0) = New RadiusSegment(oRadius(0).Radius, oRadius(0).CenterX, oRadius(0).CenterY, oRadius(0).StartAngle, oRadius(0).EndAngle)
        End If
        If oCompSeg2.Seg.SegmentType = 0 Then
            oLines(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            oSegment(1) = New LineSegment(oLines(1).StartX, oLines(1).StartY, oLines(1).EndX, oLines(1).EndY)
        Else
            oRadius(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            oSegment(1) = New RadiusSegment(oRadius(1).Radius, oRadius(1).CenterX, oRadius(1).CenterY, oRadius(1).StartAngle, oRadius(1).EndAngle)
        End If
        Fillet(oSegment(0), oSegment(1))
        If oSegment(0).SegmentType = 0 Then
            oLine = DirectCast(oSegment(0), LineSegment)
            oReturnVals(0) = oLine.EndX
            oReturnVals(1) = oLine.EndY

        Else
            If oSegment(1).SegmentType = 0 Then
                oLine = DirectCast(oSegment(1), LineSegment)
                oReturnVals(0) = oLine.StartX
                oReturnVals(1) = oLine.StartY
            Else
                If oRadius(0).CenterX = oRadius(1).CenterX And oRadius(0).CenterY = oRadius(1).CenterY Then
                    oReturnVals(0) = oRadius(0).CenterX + (oRadius(0).Radius * Math.Cos(oRadius(0).StartAngle))
                    oReturnVals(1) = oRadius(0).CenterY + (oRadius(0).Radius * Math.Sin(oRadius(0).StartAngle))

                ElseIf oRadius(0).StartAngle + oRadius(0).EndAngle + 0.03125F > oRadius(1).StartAngle And oRadius(0).StartAngle + oRadius(0).EndAngle - 0.03125F < oRadius(1).StartAngle Then
                    oReturnVals(0) = oRadius(0).CenterX + (oRadius(0).Radius * Math.Cos(oRadius(0).StartAngle + oRadius(0).EndAngle))
                    oReturnVals(1) = oRadius(0).CenterY + (oRadius(0).Radius * Math.Sin(oRadius(0).StartAngle + oRadius(0).EndAngle))
                ElseIf oRadius(1).StartAngle + oRadius(1).EndAngle + 0.03125F > oRadius(0).StartAngle And oRadius(1).StartAngle + oRadius(1).EndAngle - 0.03125F < oRadius(0).StartAngle Then
                    oReturnVals(0) = oRadius(0).CenterX + (oRadius(0).Radius * Math.Cos(oRadius(0).StartAngle))
                    oReturnVals(1) = oRadius(0).CenterY + (oRadius(0).Radius * Math.Sin(oRadius(0).StartAngle))
                Else

                    oRadius(0) = DirectCast(oSegment(0), RadiusSegment)
                    oRadius(1) = DirectCast(oSegment(1), RadiusSegment)
                    oReturnVals(0) = oRadius(0).CenterX + (oRadius(0).Radius * Math.Cos(oRadius(0).StartAngle))
                    oReturnVals(1) = oRadius(0).CenterY + (oRadius(0).Radius * Math.Sin(oRadius(0).StartAngle))
                End If
            End If
        End If
        Return oReturnVals
    End Function
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment) As Boolean
        Dim tLine1 As LineSegment
        Dim tLine2 As LineSegment
        Dim tRadius(1) As RadiusSegment
        Dim XCoord As Double
        Dim YCoord As Double
        Dim tStatus As Boolean
        Dim LegA As Double
        Dim LegB As Double
        Dim LegC As Double
        Dim AngleCA As Double
        Dim AngleCB As Double
        Dim tempX As Double
        Dim tempY As Double

        If ISeg1.SegmentType = 0 And ISeg2.SegmentType = 0 Then
            'Line-Line
            tLine1 = DirectCast(ISeg1, LineSegment)
            tLine2 = DirectCast(ISeg2, LineSegment)
            tStatus = GetConnectionPoint(tLine1, tLine2, XCoord, YCoord)
            If tStatus = True Then
                tLine1.EndX = XCoord
                tLine1.EndY = YCoord
                tLine2.StartX = XCoord
                tLine2.StartY = YCoord
            End If
        ElseIf (ISeg1.SegmentType = 0 And ISeg2.SegmentType = 1) Or (ISeg1.SegmentType = 1 And ISeg2.SegmentType = 0) Then
            'Line-Radius

            If ISeg1.SegmentType = 0 Then
                GetLineRadiusConnection(ISeg1, ISeg2)
            Else
                'Reverse by creating a line whose start is the other's end
                tLine2 = DirectCast(ISeg2, LineSegment)
                tLine1 = New LineSegment
                tLine1.StartX = tLine2.EndX
                tLine1.StartY = tLine2.EndY
                tLine1.EndX = tLine2.StartX
                tLine1.EndY = tLine2.StartY
                GetLineRadiusConnection(tLine1, ISeg1)
                tLine2.StartX = tLine1.EndX
                tLine2.StartY = tLine1.EndY
                tLine2.EndX = tLine1.StartX
                tLine2.EndY = tLine1.StartY
                ISeg2 = tLine2
            End If

        Else
            'Radius-Radius.  Circle to Circle.
            'Only create a Connection if the segments are not already touching each other
            tRadius(0) = DirectCast(ISeg1, RadiusSegment)
            tRadius(1) = DirectCast(ISeg2, RadiusSegment)
            If tRadius(0).StartAngle + tRadius(0).EndAngle = tRadius(1).StartAngle Then
                'They Touch.
            ElseIf tRadius(1).StartAngle + tRadius(1).EndAngle = tRadius(0).StartAngle Then
                'They Touch.
            Else
                'Calculate the Points where these two intersect.
                LegC = Math.Sqrt(Math.Pow((tRadius(0).CenterX - tRadius(1).CenterX), 2) + Math.Pow((tRadius(0).CenterY - tRadius(1).CenterY), 2))
                LegA = ((Math.Pow(tRadius(0).Radius, 2) - Math.Pow(tRadius(1).Radius, 2)) + Math.Pow(LegC, 2)) / (2 * LegC)
                LegB = Math.Sqrt(Math.Pow(tRadius(0).Radius, 2) - Math.Pow(LegA, 2))
                tempX = tRadius(0).CenterX + (LegA * (tRadius(1).CenterX - tRadius(0).CenterX)) / LegC
                tempY = tRadius(0).CenterY + (LegA * (tRadius(1).CenterY - tRadius(0).CenterY)) / LegC
                'Point of intersection: tempx + (b/d)*(y2-y1), tempy - (b/d)*(x2-x1)
                XCoord = tempX + (LegB * (tRadius(1).CenterY - tRadius(0).CenterY)) / LegC
                YCoord = tempY - (LegB * (tRadius(1).CenterX - tRadius(0).CenterX)) / LegC
                AngleCA = GetAngle(tRadius(0).CenterX, tRadius(0).CenterY, XCoord, YCoord)
                tRadius(0).EndAngle = tRadius(0).EndAngle + (tRadius(0).StartAngle - AngleCA)
                tRadius(0).StartAngle = AngleCA

                AngleCB = GetAngle(tRadius(1).CenterX, tRadius(1).CenterY, XCoord, YCoord)
                tRadius(1).EndAngle = AngleCB - tRadius(1).StartAngle
                ISeg1 = New RadiusSegment(tRadius(0).Radius, tRadius(0).CenterX, tRadius(0).CenterY, tRadius(0).StartAngle, tRadius(0).EndAngle)
                ISeg2 = New RadiusSegment(tRadius(1).Radius, tRadius(1).CenterX, tRadius(1).CenterY, tRadius(1).StartAngle, tRadius(1).EndAngle)

            End If
        End If

    End Function
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim tLine As New LineSegment
        Dim tAngle As Double
        tAngle = GetAngle(oLine)
        tLine.StartX = oLine.StartX + (oDist * Math.Sin(tAngle))
        tLine.StartY = oLine.StartY - (oDist * Math.Cos(tAngle))
        tLine.EndX = oLine.EndX + (oDist * Math.Sin(tAngle))
        tLine.EndY = oLine.EndY - (oDist * Math.Cos(tAngle))

        Return tLine

    End Function

    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim tRad As New RadiusSegment


        tRad.CenterX = oRadius.CenterX
        tRad.CenterY = oRadius.CenterY
        tRad.EndAngle = oRadius.EndAngle
        tRad.Radius = oRadius.Radius - Dist
        tRad.StartAngle = oRadius.StartAngle
        Return tRad

    End Function

    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        Dim m1 As Double
        Dim m2 As Double
        Dim b1 As Double
        Dim b2 As Double
        Dim tSuccess As Boolean


        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            'Need to Calc for Vertical Lines
            If (Line1.StartX = Line1.EndX) And (Line2.StartX = Line2.EndX) Then
            Else
                Dim hLine As LineSegment
                Dim vLine As LineSegment
                Dim tempAngle As Double

                If Line1.StartX = Line1.EndX Then
                    hLine = Line1
                    vLine = Line2
                Else
                    vLine = Line1
                    hLine = Line2
                End If
                tempAngle = GetAngle(vLine)
                tSuccess = True
                XCoord = hLine.StartX
                YCoord = vLine.StartY + (XCoord - vLine.StartX) * Math.Tan(tempAngle)
            End If
        Else
            m1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            m2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)

            If m1 <> m2 Then
                b1 = ((Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)) * (-Line1.StartX) + Line1.StartY
                b2 = ((Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)) * (-Line2.StartX) + Line2.StartY

                'X Coord
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = (b2 - b1) / (m1 - m2)
                End If
                'Y Coord
                If Line1.EndX = Line1.StartX Then
                    YCoord = (m2 * XCoord) + b2
                Else
                    YCoord = (m1 * XCoord) + b1
                End If
                tSuccess = True
            End If
        End If
        If tSuccess Then
            Return True
        End If
        Return tSuccess
    End Function

    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment) As LineSegment
        Dim x As Single
        Dim y As Single
        Dim tAngleA As Double
        Dim AngleB As Double
        Dim AngleC As Double
        Dim LegA As Double
        Dim LegC As Double
        Dim xPoint(1) As Single
        Dim DistanceD(1) As Double

        Dim xPointtemp(1) As Single
        Dim tLineSeg As LineSegment
        Dim sAngle As Double
        Dim tAngle As Double
        Dim cx As Single
        Dim cy As Single
        Dim LegB As Single
        Dim temp As Double
        'Segments StartX and StartY should help find to point on the line
        Dim tempOCD As Double

        Dim ConstantIn As Double = (Math.PI / 180)
        x = LineSeg.StartX
        y = LineSeg.StartY

        tAngleA = GetAngle(LineSeg)
        cx = RadiusSeg.CenterX
        cy = RadiusSeg.CenterY
        LegB = RadiusSeg.Radius
        temp = LegB
        LegC = Math.Sqrt(Math.Pow((x - cx), 2) + Math.Pow((y - cy), 2))
        sAngle = GetAngle(x, y, cx, cy)
        tAngle = Math.Abs(sAngle - tAngleA)
        If tAngle > Math.PI Then
            tAngle = ((2 * Math.PI) - tAngle)
        End If
        tempOCD = LegC * Math.Sin(tAngle)
        tempOCD = tempOCD / LegB
        'Check For NAN
        If (tempOCD + ConstantIn >= 1) Then
            AngleB = (Math.PI / 2)
            AngleC = Math.PI - (AngleB) - tAngle
            LegA = Math.Sqrt(Math.Pow(LegC, 2) + Math.Pow(LegB, 2) - (2 * LegC * LegB * Math.Cos(AngleC)))
        Else
            AngleB = Math.Asin(tempOCD)
            AngleC = Math.PI - (AngleB) - tAngle
            LegA = Math.Sqrt(Math.Pow(LegC, 2) + Math.Pow(LegB, 2) - (2 * LegC * LegB * Math.Cos(AngleC)))
            xPoint(0) = x + (LegA * Math.Cos(tAngleA))
            xPoint(1) = y + (LegA * Math.Sin(tAngleA))
            DistanceD(0) = Math.Sqrt(Math.Pow((xPoint(0) - LineSeg.EndX), 2) + Math.Pow((xPoint(1) - LineSeg.EndY), 2))
            AngleB = Math.PI - AngleB
            AngleC = Math.PI - (AngleB) - tAngle
            temp = Math.Sqrt(Math.Pow(LegC, 2) + Math.Pow(LegB, 2) - (2 * LegC * LegB * Math.Cos(AngleC)))
            xPointtemp(0) = x + (temp * Math.Cos(tAngleA))
            xPointtemp(1) = y + (temp * Math.Sin(tAngleA))
            DistanceD(1) = Math.Sqrt(Math.Pow((xPointtemp(0) - LineSeg.EndX), 2) + Math.Pow((xPointtemp(1) - LineSeg.EndY), 2))
            If (DistanceD(1) < DistanceD(0)) Then
                LegA = temp
            End If
        End If
        xPoint(0) = x + (LegA * Math.Cos(tAngleA))
        xPoint(1) = y + (LegA * Math.Sin(tAngleA))
        LineSeg.EndX = xPoint(0)
        LineSeg.EndY = xPoint(1)

        Return tLineSeg

    End Function

    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        Dim tAngle As Double

        tAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        Return tAngle

    End Function
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double

        ' This will change from the analytical angle to the physical angle.
        Dim TempAngles As Double
        Dim Altangle As Double

        TempAngles = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))

        Altangle = TempAngles

        Return Altangle

    End Function
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, ByVal TempEndX As Double, ByVal TempEndY As Double) As Double
        Dim tAngle As Double

        Dim AngleVal As Double

        If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
            If TempStartY < TempEndY Then
                tAngle = (Math.PI / 2)

            Else
                tAngle = ((3 * Math.PI) / 2)

            End If
        Else
            tAngle = Math.Atan(Math.Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
            If TempStartX < TempEndX Then
                'First Quadrant/Fourth
                If TempStartY < TempEndY Then
                    'First Quadrant
                    tAngle = tAngle
                Else
                    ' Fourth Quadrant
                    tAngle = (2 * Math.PI) - tAngle
                End If
            Else
                '2nd or 3rd Quadrant
                If TempStartY < TempEndY Then
                    'Second Quadrant
                    tAngle = (Math.PI) - tAngle
                Else
                    'Third Quadrant
                    tAngle = (Math.PI) + tAngle
                End If
            End If
        End If

        Do While tAngle >= (2 * Math.PI)
            tAngle = tAngle - (2 * Math.PI)
        Loop

        AngleVal = tAngle
        Return AngleVal

    End Function
    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal PartCode As String, ByRef x As RenderControl.Primes.LayerContainer)
        x.AddPrime(New RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, PartCode, 14, Color.White, "Arial", 0, RenderControl.Primes.DimensionOrientation.Horizontal, False))
    End Sub

    Private Sub AddText(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Text As String, ByVal TextSize As Integer, ByRef x As RenderControl.Primes.LayerContainer)
        x.AddPrime(New RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, Text, TextSize, Color.White, "Arial", 0, RenderControl.Primes.DimensionOrientation.Horizontal, False))
    End Sub
    Private Sub AddTextWithFontStyle(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal Text As String, ByVal TextSize As Integer, ByVal aFontStyle As FontStyle, ByRef x As RenderControl.Primes.LayerContainer)
        x.AddPrime(New RenderControl.Primes.DrawDimensionLine(StartX, StartY, EndX, EndY, 0, Text, TextSize, Color.White, "Arial", aFontStyle, RenderControl.Primes.DimensionOrientation.Horizontal, False))
    End Sub


#Region "Structures and Enumerations"
    Public Structure RadiusBox
        Dim StartPoint As Point
        Dim EndPoint As Point
    End Structure
    Public Structure CompSegment
        Dim SegList As SegmentList
        Dim Seg As ISegment
        Dim Orientation As Orientation
        'Settings for the Side.'
        Dim LineSeg As LineSegment
        Dim RadSeg As RadiusSegment
        Dim StartAngle As Double
        Dim EndAngle As Double
        Dim StartCutAngle As Double
        Dim EndCutAngle As Double
        Dim StartPoint As Point
        Dim EndPoint As Point
        Dim CompLength As Double
        Dim OSRadius As Single
        Dim ISRadius As Single
        Dim OAWidth As Single
        Dim OAHeight As Single
        Dim RadiusBox As RadiusBox
    End Structure

    Public Enum Orientation
        None
        Sill
        LeftSide
        Head
        RightSide
        LeftStepHead
        RightStepHead
        OctagonHead
    End Enum

    Public Structure CompSettings
        Dim SillO As Single
        Dim SideO As Single
        Dim HeadO As Single
        Dim SillT As Single
        Dim SideT As Single
        Dim HeadT As Single
        Dim RectSill As ConstructionType
        Dim RectHead As ConstructionType
        Dim PolyPointHead As ConstructionType
        Dim PolyPointSill As ConstructionType
        Dim PolyTrapSSide As ConstructionType
        Dim PolyTrapTSide As ConstructionType
        Dim PolyClipHead As ConstructionType
        Dim PolyParaSill As ConstructionType
        Dim PolyParaHead As ConstructionType
        Dim RadSill As ConstructionType
        Dim RadEyeSill As ConstructionType
        Dim RadQEyeTSide As ConstructionType
        Dim RadExtEyeSide As ConstructionType
        Dim RadGothicHead As ConstructionType
    End Structure
    Public Enum ConstructionType
        Miter
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum
    Public Structure InsertCordinates
        Dim StartX As Single
        Dim EndX As Single
        Dim StartY As Single
        Dim EndY As Single
        Dim Width As Single
        Dim Height As Single
        Dim Operation As String
    End Structure
    Public Enum RoundDirection
        Nearest
        Up
        Down
    End Enum

    Public Structure StileRail
        Dim StartX As Single
        Dim StartY As Single
        Dim EndX As Single
        Dim EndY As Single
        Dim Width As Single
        Dim Height As Single
        Dim oSegs() As CompSegment
        Dim PanelType As String
        Dim Row As Integer
    End Structure
#End Region
End Class
