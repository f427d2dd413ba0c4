''' <summary>
''' Turns an outline made of line and arc components into a tally of properties, and also supplies a
''' fixed table of such tallies keyed by ExtendedShapes. CreateStandardShapeDefinitions builds that
''' table once, when the class is first used. LoadStandardShapeDefinitions then adds its entries to
''' any dictionary it is given, and GenerateStandardShapeDefinitions uses it to fill a new
''' dictionary. The ADP and TCD entry points pass a newly constructed ShapeDefinition and a
''' Components list to one private routine. That routine walks the list twice and writes every
''' property key once. Table entries list only the keys each shape sets, while derived definitions
''' carry every key, zeros included.
''' </summary>
Public MustInherit Class AShapeDefinitionFactory
    Implements IShapeDefinitionFactory


    ''' <summary>
    ''' Filled by the shared field initializer when the type is initialised, so every derived
    ''' factory reads the same table. ReadOnly fixes only the reference held here, not the contents
    ''' of the dictionary it points to.
    ''' </summary>
    Private Shared ReadOnly CachedStandardShapeDefinitions As IShapeDefinitionDictionary = CreateStandardShapeDefinitions()

    ''' <summary>
    ''' Each call returns a new ShapeDefinitionDictionary filled from the shared table. Adding
    ''' entries to or removing entries from the returned dictionary therefore leaves the table's own
    ''' key set as it was.
    ''' </summary>
    Public Function GenerateStandardShapeDefinitions() As IShapeDefinitionDictionary Implements IShapeDefinitionFactory.GenerateStandardShapeDefinitions
        Dim mReturn As New ShapeDefinitionDictionary
        ' The Boolean result is ignored because LoadStandardShapeDefinitions returns True whenever
        ' its loop finishes.
        LoadStandardShapeDefinitions(mReturn)
        Return mReturn
    End Function

    ''' <summary>
    ''' Hands a newly constructed ShapeDefinition to LoadDefinitionFromADP.
    ''' LoadDefinitionFromComponents writes every key with Add, and starting from a fresh object
    ''' keeps a second derivation from writing the same keys into a definition that already has
    ''' them.
    ''' </summary>
    Public Function GenerateDefinitionFromADP(SourceADP As AAdvacnedDrawingParametric) As IShapeDefinition Implements IShapeDefinitionFactory.GenerateDefinitionFromADP
        Dim mReturn As New ShapeDefinition
        LoadDefinitionFromADP(SourceADP, mReturn)
        Return mReturn
    End Function

    ''' <summary>
    ''' Follows the same pattern as GenerateDefinitionFromADP, but the components come from a
    ''' dimensioning template. The loader's True result is discarded.
    ''' </summary>
    Public Function GenerateDefinitionFromTCD(SourceTCD As IDimensioningTemplate) As IShapeDefinition Implements IShapeDefinitionFactory.GenerateDefinitionFromTCD
        Dim mReturn As New ShapeDefinition
        LoadDefinitionFromTCD(SourceTCD, mReturn)
        Return mReturn
    End Function

    ''' <summary>
    ''' Builds the reference table with one ShapeDefinition per ExtendedShapes value, each holding
    ''' only the keys that describe that shape. In every entry, counting an absent key as zero,
    ''' ComponentCount equals LineComponentCount plus RadiusComponentCount, and LineComponentCount
    ''' equals the vertical, horizontal and sloped counts added together. For example, the clipped
    ''' corner gives 5 = 5 + 0 and 5 = 2 + 2 + 1.
    ''' </summary>
    Private Shared Function CreateStandardShapeDefinitions() As ShapeDefinitionDictionary
        Dim mReturn As New ShapeDefinitionDictionary
        ' A reused holder for entries that get no variable of their own. Each block assigns New
        ' ShapeDefinition before its Add calls, so the entry already stored in mReturn keeps its
        ' own property set and is not altered by the next block.
        Dim newDefinition As ShapeDefinition

        ' Four lines: two vertical and two horizontal. One symmetrical pair is what the derivation
        ' below finds for a w-by-h rectangle with w unequal to h. Only the two vertical sides pass
        ' its test, because only their three offsets all point the same horizontal way.
        Dim rectangle As New ShapeDefinition
        rectangle.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        rectangle.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 4)
        rectangle.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        rectangle.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 2)
        rectangle.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        mReturn.Add(ExtendedShapes.Rectangle, rectangle)

        ' Three lines: one horizontal and two sloped. Both sloped lines are X-positive, and one
        ' rises while the other falls in Y, so the X tallies (2) and the Y tallies (1 + 1) each
        ' add up to the two sloped lines.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        mReturn.Add(ExtendedShapes.IsoscelesTriangle, newDefinition)

        ' One line of each orientation. The single sloped line carries an X-positive key but no Y
        ' key, so this entry makes no statement about the Y sign.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 1)
        mReturn.Add(ExtendedShapes.RightTriangle, newDefinition)

        ' The isosceles counts plus two vertical lines (5 = 2 + 1 + 2) and a second symmetrical
        ' pair. This is the only entry that sets FirstYSlopedLinePositive, which the derivation
        ' makes True when the first sloped line it counts rises in Y.
        Dim extendedIsoscelesTriangle As New ShapeDefinition
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 5)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 5)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 2)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 2)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 1)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 1)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 2)
        extendedIsoscelesTriangle.Properties.Add(ShapeDefinitionPropertyTypes.FirstYSlopedLinePositive, True)
        mReturn.Add(ExtendedShapes.ExtendedIsoscelesTriangle, extendedIsoscelesTriangle)

        ' The right-triangle lines plus one more vertical line, giving 4 = 2 + 1 + 1. There is no
        ' symmetry key.
        Dim extendedRightTriangle As New ShapeDefinition
        extendedRightTriangle.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        extendedRightTriangle.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 4)
        extendedRightTriangle.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        extendedRightTriangle.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        extendedRightTriangle.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 1)
        extendedRightTriangle.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 1)
        mReturn.Add(ExtendedShapes.ExtendedRightTriangle, extendedRightTriangle)

        ' Two vertical and two horizontal lines plus one X-positive sloped line, giving 5 lines in
        ' all.
        Dim clippedCornerDefinition As New ShapeDefinition
        clippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 5)
        clippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 5)
        clippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        clippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 2)
        clippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 1)
        clippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 1)
        mReturn.Add(ExtendedShapes.ClippedCorner, clippedCornerDefinition)

        ' Two sloped lines, both X-positive, one rising and one falling in Y, on top of two
        ' vertical and two horizontal lines (6 = 2 + 2 + 2), with two symmetrical pairs.
        Dim doubleClippedCornerDefinition As New ShapeDefinition
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 6)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 6)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 2)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 2)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 2)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 1)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 1)
        doubleClippedCornerDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 2)
        mReturn.Add(ExtendedShapes.DoubleClippedCorner, doubleClippedCornerDefinition)

        ' Eight lines split 2 + 2 + 4. The four sloped lines divide evenly across both X signs and
        ' both Y signs. Apart from the three parallelogram entries, this is the only entry with an
        ' XNegativeSlopedLineCount above zero.
        Dim newOctagon As New ShapeDefinition
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 8)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 8)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 2)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 4)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 2)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.XNegativeSlopedLineCount, 2)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 2)
        newOctagon.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 2)
        mReturn.Add(ExtendedShapes.Octagon, newOctagon)

        ' The first entry with an arc: one horizontal line running toward negative X plus one
        ' negative-sweep arc classed as minor. In the derivation, minor means the arc is neither a
        ' half nor a quarter circle within 0.0001 and its sweep is below π + 0.0001.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 1)
        mReturn.Add(ExtendedShapes.Eyebrow, newDefinition)

        ' The same counts as Eyebrow except the arc class. A sweep of π is counted as a half
        ' circle instead of a minor arc, never as both.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HalfCircleRadiusCount, 1)
        mReturn.Add(ExtendedShapes.HalfRound, newDefinition)

        ' Eyebrow plus one vertical line (3 = 2 + 1). HasTallSide is False. The derivation can
        ' only set that flag when at least two vertical lines differ in length by more than 0.001,
        ' so a single vertical line always yields False.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.QuarterEyebrow, newDefinition)

        ' The QuarterEyebrow counts with a quarter-circle arc, meaning a sweep within 0.0001 of
        ' π/2, in place of the minor arc.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.QuarterCircleRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.QuarterRound, newDefinition)

        ' One horizontal line and two negative-sweep arcs, each covering a single quadrant,
        ' forming one symmetrical pair.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SingleQuadrantRadiusCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        mReturn.Add(ExtendedShapes.GothicEyebrow, newDefinition)

        ' Three minor arcs on one horizontal line. It records two perpendicular hits, each counted
        ' when a neighbouring line, lengthened by the arc's radius at both ends, passes through
        ' the arc's centre.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.PerpendicularRadiusLineIntersectionCount, 2)
        mReturn.Add(ExtendedShapes.Ellipse, newDefinition)

        ' Eyebrow raised on two vertical lines: 4 = 3 + 1 components and 3 = 2 + 1 lines, with one
        ' symmetrical pair. HasTallSide is False, which the derivation gives when the verticals
        ' agree within 0.001 or the longer one reaches the full bounds height.
        Dim newExtendedEyebrow As New ShapeDefinition
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 1)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        newExtendedEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.ExtendedEyebrow, newExtendedEyebrow)

        ' The same counts as ExtendedEyebrow but with no symmetry key, and with both HasShortSide
        ' and HasTallSide True. Traced through the derivation, verticals of 3 and 4 under an arc
        ' peaking at height 5 give 3 < 4.999, 4 < 4.999 and 4 − 3 > 0.001, so both flags come out
        ' True.
        Dim newAsymmetricalEyebrow As New ShapeDefinition
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 1)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, True)
        newAsymmetricalEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, True)
        mReturn.Add(ExtendedShapes.ExtendedAsymmetricalEyebrow, newAsymmetricalEyebrow)

        ' A half-circle arc on one horizontal line and two vertical lines, with one symmetrical
        ' pair and HasTallSide False.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HalfCircleRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.ExtendedHalfRound, newDefinition)

        ' The same counts as ExtendedEyebrow, but no SymmetricalComponentPairCount key is set
        ' here.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.ExtendedQuarterEyebrow, newDefinition)

        ' The ExtendedQuarterEyebrow counts with a quarter-circle arc in place of the minor arc.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.QuarterCircleRadiusCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.ExtendedQuarterRound, newDefinition)

        ' GothicEyebrow on two vertical lines: 5 = 3 + 2 components, and the pair count rises from
        ' 1 to 2.
        newDefinition = New ShapeDefinition
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 5)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SingleQuadrantRadiusCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 2)
        newDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.ExtendedGothicEyebrow, newDefinition)

        ' Ellipse on two vertical lines: 6 = 3 + 3 components, with HasShortSide True. It records
        ' two flush hits, the case where a neighbouring line misses the arc centre when lengthened
        ' but IsLineTangent accepts it.
        Dim newExtendedEllipse As New ShapeDefinition
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 6)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 3)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 3)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 3)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 2)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, True)
        newExtendedEllipse.Properties.Add(ShapeDefinitionPropertyTypes.FlushRadiusLineIntersectionCount, 2)
        mReturn.Add(ExtendedShapes.ExtendedEllipse, newExtendedEllipse)

        ' Two minor arcs with three lines. One arc-to-line contact is flush and one is
        ' perpendicular, so each intersection tally holds 1.
        Dim newExtendedQuarterEllipse As New ShapeDefinition
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 5)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, True)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.FlushRadiusLineIntersectionCount, 1)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.PerpendicularRadiusLineIntersectionCount, 1)
        mReturn.Add(ExtendedShapes.ExtendedQuarterEllipse, newExtendedQuarterEllipse)

        ' The variable is reused for the QuarterEllipse entry. Assigning New ShapeDefinition first
        ' keeps the ExtendedQuarterEllipse entry just stored unchanged. This entry has a single
        ' vertical line and two perpendicular hits.
        newExtendedQuarterEllipse = New ShapeDefinition
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 1)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 2)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        newExtendedQuarterEllipse.Properties.Add(ShapeDefinitionPropertyTypes.PerpendicularRadiusLineIntersectionCount, 2)
        mReturn.Add(ExtendedShapes.QuarterEllipse, newExtendedQuarterEllipse)

        ' The smallest entry: one component that is an arc, and no line keys at all.
        Dim fullCircle As New ShapeDefinition
        fullCircle.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 1)
        fullCircle.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 1)
        mReturn.Add(ExtendedShapes.FullCircle, fullCircle)

        ' Four arcs and no lines, each covering two quadrants. HasMajorRadius and HasMinorRadius
        ' are both True; the derivation only sets them together, when the smallest and largest
        ' radius differ by more than 0.001.
        Dim newOval As New ShapeDefinition
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 4)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, 4)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, 4)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.DoubleQuadrantRadiusCount, 4)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.HasRadius, True)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.HasMajorRadius, True)
        newOval.Properties.Add(ShapeDefinitionPropertyTypes.HasMinorRadius, True)
        mReturn.Add(ExtendedShapes.FullOval, newOval)

        ' Two vertical lines running opposite ways and two sloped lines covering all four sign
        ' tallies once. It also carries location counts, one component each at head, sill, left
        ' side and right side, which the derivation reads from each component's ComponentLocation.
        Dim parallelogram As New ShapeDefinition
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 4)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 2)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.PositiveVerticalLineCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.NegativeVerticalLineCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.XNegativeSlopedLineCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.LeftSideComponentCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.RightSideComponentCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HeadComponentCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.SillComponentCount, 1)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, True)
        parallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.Parallelogram, parallelogram)

        ' Horizontal counterpart of the parallelogram: no vertical lines and two horizontal lines
        ' running opposite ways. Zero counts are written out explicitly here, unlike most entries.
        Dim flatParallelogram As New ShapeDefinition
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 4)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 0)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 2)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 2)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.PositiveVerticalLineCount, 0)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.NegativeVerticalLineCount, 0)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.PositiveHorizontalLineCount, 1)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 1)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.XNegativeSlopedLineCount, 1)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 1)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 1)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, False)
        flatParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.FlatParallelogram, flatParallelogram)

        ' Two opposite vertical lines, two sloped lines and no horizontal line. HasShortSide True
        ' corresponds to a vertical line shorter than the bounds height by more than 0.001.
        Dim PitchedParallelogram As New ShapeDefinition
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 4)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 0)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 2)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.PositiveVerticalLineCount, 1)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.NegativeVerticalLineCount, 1)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.PositiveHorizontalLineCount, 0)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 0)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 1)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.XNegativeSlopedLineCount, 1)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 1)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 1)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, True)
        PitchedParallelogram.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        mReturn.Add(ExtendedShapes.PitchedParallelogram, PitchedParallelogram)

        ' Two horizontal and two X-positive sloped lines with one symmetrical pair. HasHeadLength
        ' is True, which the derivation sets when the shortest horizontal line is shorter than the
        ' bounds width by more than 0.001. For example, a 4-wide top line over a 10-wide bottom
        ' gives 4 < 9.999.
        Dim truncatedHip As New ShapeDefinition
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 4)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 4)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 0)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 2)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, 2)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.PositiveVerticalLineCount, 0)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.NegativeVerticalLineCount, 0)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.PositiveHorizontalLineCount, 1)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, 1)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, 2)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.XNegativeSlopedLineCount, 0)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, 1)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, 1)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, 1)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, False)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, False)
        truncatedHip.Properties.Add(ShapeDefinitionPropertyTypes.HasHeadLength, True)
        mReturn.Add(ExtendedShapes.TruncatedHip, truncatedHip)

        ' Mixes location counts (two head components) with two single-quadrant arcs and one flush
        ' contact. Zero-valued keys are listed explicitly.
        Dim extendedQuarterEllipticalMajorEyebrow As New ShapeDefinition
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, 5)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, 3)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, 2)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, 2)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, 1)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HasRadius, True)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HasMinorRadius, True)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HasMajorRadius, True)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, True)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.HeadComponentCount, 2)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.SillComponentCount, 1)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.RightSideComponentCount, 1)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.LeftSideComponentCount, 1)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.SingleQuadrantRadiusCount, 2)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.DoubleQuadrantRadiusCount, 0)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.FlushRadiusLineIntersectionCount, 1)
        extendedQuarterEllipticalMajorEyebrow.Properties.Add(ShapeDefinitionPropertyTypes.PerpendicularRadiusLineIntersectionCount, 0)
        mReturn.Add(ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow, extendedQuarterEllipticalMajorEyebrow)

        Return mReturn
    End Function

    ''' <summary>
    ''' Calls the target's Add once per table entry, passing each key and definition as stored, and
    ''' returns True when the loop ends. The shared table is only enumerated. What happens when the
    ''' target already holds a key is decided by that dictionary's Add.
    ''' </summary>
    Public Function LoadStandardShapeDefinitions(TargetDefinitionDictionary As IShapeDefinitionDictionary) As Boolean Implements IShapeDefinitionFactory.LoadStandardShapeDefinitions
        Dim SourceDictionary As IShapeDefinitionDictionary = CachedStandardShapeDefinitions
        For Each kvp As KeyValuePair(Of ExtendedShapes, IShapeDefinition) In SourceDictionary
            TargetDefinitionDictionary.Add(kvp.Key, kvp.Value)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Reads the ADP's Components list. TargetDefinition should not already hold the derived keys,
    ''' because each one is written with Add.
    ''' </summary>
    Public Function LoadDefinitionFromADP(SourceADP As AAdvacnedDrawingParametric, TargetDefinition As IShapeDefinition) As Boolean Implements IShapeDefinitionFactory.LoadDefinitionFromADP
        Return LoadDefinitionFromComponents(SourceADP.Components, TargetDefinition)
    End Function

    ''' <summary>
    ''' Reads the Components list of the dimensioning template and goes through the same derivation
    ''' as the ADP path.
    ''' </summary>
    Public Function LoadDefinitionFromTCD(SourceTCD As IDimensioningTemplate, TargetDefinition As IShapeDefinition) As Boolean Implements IShapeDefinitionFactory.LoadDefinitionFromTCD
        Return LoadDefinitionFromComponents(SourceTCD.Components, TargetDefinition)
    End Function

    ''' <summary>
    ''' Derives a full property set from an ordered outline. The first pass finds the bounding box
    ''' of all Line and Radius components. The second pass visits each component along with its
    ''' neighbours, treating the list as a closed loop, and tallies line orientations, arc sweeps
    ''' and classes, arc-to-line contacts, symmetrical pairs, locations and side and radius
    ''' extremes. The extremes are then compared with the box to set flags, and every tally is added
    ''' to TargetDefinition.
    ''' </summary>
    Private Function LoadDefinitionFromComponents(SourceComponents As List(Of IComponent), TargetDefinition As IShapeDefinition) As Boolean
        Dim lineComponentCount As Integer = 0
        Dim radiusComponentCount As Integer = 0

        Dim verticalLineCount As Integer = 0
        Dim horizontalLineCount As Integer = 0
        Dim slopedLineCount As Integer = 0

        Dim positiveVerticalLineCount As Integer = 0
        Dim negativeVerticalLineCount As Integer = 0
        Dim positiveHorizontalLineCount As Integer = 0
        Dim negativeHorizontalLineCount As Integer = 0

        Dim xPositiveSlopedLineCount As Integer = 0
        Dim xNegativeSlopedLineCount As Integer = 0
        Dim yPositiveSlopedLineCount As Integer = 0
        Dim yNegativeSlopedLineCount As Integer = 0

        Dim firstSlopedLinePositive As Boolean = False

        Dim positiveSweepRadiusCount As Integer = 0
        Dim negativeSweepRadiusCount As Integer = 0

        Dim minorArcRadiusCount As Integer = 0
        Dim majorArcRadiusCount As Integer = 0

        Dim singleQuadrantRadiusCount As Integer = 0
        Dim doubleQuadrantRadiusCount As Integer = 0
        Dim tripleQuadrantRadiusCount As Integer = 0
        Dim quadQuadrantRadiusCount As Integer = 0

        Dim halfCircleRadiusCount As Integer = 0
        Dim quarterCircleRadiusCount As Integer = 0

        Dim flushRadiusLineIntersectionCount As Integer = 0
        Dim perpendicularRadiusLineIntersectionCount As Integer = 0

        Dim symmetricalComponentPairCount As Integer = 0

        Dim leftSideComponentCount As Integer = 0
        Dim rightSideComponentCount As Integer = 0
        Dim headComponentCount As Integer = 0
        Dim sillComponentCount As Integer = 0

        Dim horizontalSideLengthsDifferent As Boolean = False
        Dim verticalSideLengthsDifferent As Boolean = False
        Dim headSideLengthsDifferent As Boolean = False

        Dim hasRadius As Boolean = False
        Dim hasMajorRadius As Boolean = False
        Dim hasMinorRadius As Boolean = False

        ' Each extreme starts at the opposite end of the Double range so the first point seen
        ' replaces it. If no Line or Radius component exists, the extremes stay put, and
        ' boundsWidth and boundsHeight come out as negative infinity because Double.MinValue −
        ' Double.MaxValue overflows.
        Dim minX As Double = Double.MaxValue
        Dim minY As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue
        Dim maxY As Double = Double.MinValue

        Dim boundsWidth As Double = Double.MinValue
        Dim boundsHeight As Double = Double.MinValue
        ' Sentinel starting values. The flag checks after the loop compare against MaxValue or
        ' MinValue to tell whether any matching line or arc was seen at all.
        Dim longestVertSideLen As Double = Double.MinValue
        Dim shortestVertSideLen As Double = Double.MaxValue
        Dim minimumRadius As Double = Double.MaxValue
        Dim shortestHorizSideLen As Double = Double.MaxValue

        ' shortestRadius and minimumRadius are updated the same way in the arc branch. HasRadius
        ' is decided from shortestRadius, and the major/minor flags from minimumRadius.
        Dim shortestRadius As Double = Double.MaxValue
        Dim longestRadius As Double = Double.MinValue

        ' Holds components already matched in a symmetrical pair. A component listed here does not
        ' start a new comparison of its own.
        Dim processedComponents As List(Of IComponent) = New List(Of IComponent)

        Dim symmetricalComponents As New List(Of IComponent)

        Dim previousComponent As IComponent
        Dim nextComponent As IComponent
        Dim tempLineComponent As LineComponent
        Dim tempPreviousLine As LineComponent
        Dim previousVector As VectorComponent
        Dim tempNextLine As LineComponent
        Dim nextVector As VectorComponent
        Dim tempProcessComponent As IComponent
        Dim vectorsAreEqual As Boolean
        Dim firstVector As VectorComponent
        Dim secondVector As VectorComponent
        Dim thirdVector As VectorComponent

        ' The first pass only widens the bounding box. Components of any type other than Line or
        ' Radius do not affect it.
        For Each currentComponent As IComponent In SourceComponents

            '-----------------------------------------------
            'In both cases we are saving off the maximum and minimum values for x and y, so we can later decide if the figure contains a head, sill, or one of the sides.
            '-----------------------------------------------
            Select Case currentComponent.ComponentType

                Case ComponentTypes.Line

                    ' CType throws InvalidCastException if ComponentType says Line but the object
                    ' is not a LineComponent, so the type tag and the class must agree.
                    tempLineComponent = CType(currentComponent, LineComponent)

                    'check start and end points for x' that are less than Min X
                    If currentComponent.StartPoint.X < minX Then
                        minX = currentComponent.StartPoint.X
                    End If

                    ' Start and end are each tested because a line may run in either direction.
                    ' For a straight line the two endpoints fully bound it.
                    If currentComponent.EndPoint.X < minX Then
                        minX = currentComponent.EndPoint.X
                    End If

                    If currentComponent.StartPoint.Y < minY Then
                        minY = currentComponent.StartPoint.Y
                    End If

                    If currentComponent.EndPoint.Y < minY Then
                        minY = currentComponent.EndPoint.Y
                    End If

                    If currentComponent.StartPoint.X > maxX Then
                        maxX = currentComponent.StartPoint.X
                    End If

                    If currentComponent.EndPoint.X > maxX Then
                        maxX = currentComponent.EndPoint.X
                    End If

                    If currentComponent.StartPoint.Y > maxY Then
                        maxY = currentComponent.StartPoint.Y
                    End If

                    If currentComponent.EndPoint.Y > maxY Then
                        maxY = currentComponent.EndPoint.Y
                    End If

                Case ComponentTypes.Radius

                    Dim currentRadius As RadiusComponent = CType(currentComponent, RadiusComponent)

                    ' Arcs are measured through GetBounds rather than their endpoints, since an
                    ' arc can reach past both ends. For example, a half circle of radius 2 from
                    ' (0,0) to (4,0) peaks 2 units off its chord.
                    Dim tempBounds As BoundsD = currentRadius.GetBounds

                    If tempBounds.Left < minX Then
                        minX = tempBounds.Left
                    End If

                    ' Bottom feeds minY and Top feeds maxY, so the box assumes Y increases toward
                    ' Top.
                    If tempBounds.Bottom < minY Then
                        minY = tempBounds.Bottom
                    End If

                    If tempBounds.Right > maxX Then
                        maxX = tempBounds.Right
                    End If

                    If tempBounds.Top > maxY Then
                        maxY = tempBounds.Top
                    End If

            End Select
        Next

        ' The box size is used after the loop to judge whether the shortest or longest vertical
        ' line, or the shortest horizontal line, spans the whole outline.
        boundsWidth = maxX - minX
        boundsHeight = maxY - minY

        Dim currentComponentIndex As Integer = 0

        ' Indices are used rather than For Each so the components before and after the current one
        ' can be reached.
        For i As Integer = 0 To SourceComponents.Count - 1

            currentComponentIndex = i

            Dim currentComponent As IComponent = SourceComponents(i)

            nextComponent = Nothing
            previousComponent = Nothing

            '---------------------------------------------------
            'This gets the two lines that sandwich a given radius - originally this code pulled the radius out of the definition, determined if a vertical or horizontal line would touch both ends then collapse the line using the radius.
            'To mimic the same effect for generating a extended shape definition from an ADP allow these two lines to also be used to check for radius touch.
            'If a radius matches a symmetrical component, but does not share intersection points this is probably a weird input shape
            '---------------------------------------------------
            If SourceComponents.Count > 1 Then
                ' Neighbours wrap around. For a list of 5, index 0 gets 4 and 1, index 4 gets 3
                ' and 0, and index 2 gets 1 and 3, so the outline is treated as closed.
                Select Case currentComponentIndex
                    Case 0
                        previousComponent = SourceComponents(SourceComponents.Count - 1)
                        nextComponent = SourceComponents(currentComponentIndex + 1)
                    Case SourceComponents.Count - 1
                        previousComponent = SourceComponents(currentComponentIndex - 1)
                        nextComponent = SourceComponents(0)
                    Case Else
                        previousComponent = SourceComponents(currentComponentIndex - 1)
                        nextComponent = SourceComponents(currentComponentIndex + 1)
                End Select
            Else
                ' A single component is its own previous and next neighbour. A lone arc therefore
                ' never reaches the Line checks below.
                previousComponent = SourceComponents(currentComponentIndex)
                nextComponent = SourceComponents(currentComponentIndex)
            End If

            'components without a meaningful length are not looked at for properties
            If currentComponent.Length > 0.001 Then

            ' Everything from here on, including pairing and location counts, is skipped for
            ' components of length 0.001 or less. Such components still count in ComponentCount,
            ' still shape the bounds, and can still act as a neighbour.
            Select Case currentComponent.ComponentType

                Case ComponentTypes.Line

                    Dim currentLine As LineComponent = CType(currentComponent, LineComponent)

                    lineComponentCount += 1

                    ' A line that GetLineOrientation reports as none of the three cases still
                    ' counts in LineComponentCount but in no orientation tally.
                    Select Case currentLine.GetLineOrientation

                        Case LineComponent.LineComponentOrientations.Vertical
                            verticalLineCount += 1

                            ' A vertical line counts as positive when EndPoint.Y is above
                            ' StartPoint.Y, and as negative otherwise. For example, (2,5)→(2,1) is
                            ' a negative vertical line.
                            If currentComponent.EndPoint.Y > currentComponent.StartPoint.Y Then
                                positiveVerticalLineCount += 1
                            Else
                                negativeVerticalLineCount += 1
                            End If

                            ' Only vertical lines feed the side-length extremes, and those
                            ' extremes alone decide HasShortSide and HasTallSide.
                            If currentComponent.Length < shortestVertSideLen Then
                                shortestVertSideLen = currentComponent.Length
                            End If

                            If currentComponent.Length > longestVertSideLen Then
                                longestVertSideLen = currentComponent.Length
                            End If

                        Case LineComponent.LineComponentOrientations.Horizontal
                            horizontalLineCount += 1

                            ' Same sign rule along X: (0,3)→(6,3) is positive and (6,3)→(0,3) is
                            ' negative.
                            If currentComponent.EndPoint.X > currentComponent.StartPoint.X Then
                                positiveHorizontalLineCount += 1
                            Else
                                negativeHorizontalLineCount += 1
                            End If

                            ' Only the shortest horizontal length is kept, since HasHeadLength
                            ' compares just that value with the bounds width.
                            If currentComponent.Length < shortestHorizSideLen Then
                                shortestHorizSideLen = currentComponent.Length
                            End If

                        Case LineComponent.LineComponentOrientations.Sloped
                            slopedLineCount += 1

                            ' Each of the four slope orientations adds one X tally and one Y
                            ' tally. For lines in these cases, XPositive + XNegative and YPositive
                            ' + YNegative each grow along with slopedLineCount.
                            Select Case currentLine.GetSlopeOrientation

                                Case LineComponent.SlopeOrientation.PositiveXPositiveY
                                    xPositiveSlopedLineCount += 1
                                    yPositiveSlopedLineCount += 1
                                Case LineComponent.SlopeOrientation.PositiveXNegativeY
                                    xPositiveSlopedLineCount += 1
                                    yNegativeSlopedLineCount += 1
                                Case LineComponent.SlopeOrientation.NegativeXPostiveY
                                    xNegativeSlopedLineCount += 1
                                    yPositiveSlopedLineCount += 1
                                Case LineComponent.SlopeOrientation.NegativeXNegativeY
                                    xNegativeSlopedLineCount += 1
                                    yNegativeSlopedLineCount += 1
                            End Select

                            ' The flag is set but never cleared. The two counts are equal only
                            ' while every sloped line so far has risen in Y, so the flag ends True
                            ' exactly when the first sloped line counted is Y-positive. If the
                            ' first is Y-negative the counts are 1 and 0, and yPositive stays at
                            ' least one behind from then on, for example 2 against 1.
                            If slopedLineCount = yPositiveSlopedLineCount Then
                                firstSlopedLinePositive = True
                            End If
                    End Select

                Case ComponentTypes.Radius

                    radiusComponentCount += 1

                    Dim currentRadius As RadiusComponent = CType(currentComponent, RadiusComponent)

                    ' The sign of SweepAngle decides the sweep tally, and a sweep of exactly zero
                    ' falls into the negative count.
                    If currentRadius.SweepAngle > 0 Then
                        positiveSweepRadiusCount += 1
                    Else
                        negativeSweepRadiusCount += 1
                    End If

                    ' Each arc lands in exactly one class, tested in order. A sweep within 0.0001
                    ' of π is a half circle, one within 0.0001 of π/2 is a quarter circle, any
                    ' other below π + 0.0001 is minor, and the rest are major. For example, −π/3
                    ' is minor, −π/2 is quarter rather than minor, and 3π/2 is major.
                    If Math.Abs(Math.Abs(currentRadius.SweepAngle) - Math.PI) < 0.0001 Then
                        halfCircleRadiusCount += 1
                    ElseIf Math.Abs(Math.Abs(currentRadius.SweepAngle) - (Math.PI / 2)) < 0.0001 Then
                        quarterCircleRadiusCount += 1
                    ElseIf Math.Abs(currentRadius.SweepAngle) < (Math.PI + 0.0001) Then
                        minorArcRadiusCount += 1
                    Else
                        majorArcRadiusCount += 1
                    End If

                    ' Groups the sixteen quadrant-span orientations by how many quadrants they
                    ' cover: one, two, three or four. Any other orientation value adds to none of
                    ' these tallies.
                    Select Case currentRadius.GetRadiusLineOrientation

                        Case RadiusComponent.RadiusComponentOrientations.TopRightQuadrantSegment, RadiusComponent.RadiusComponentOrientations.TopLeftQuadrantSegment, RadiusComponent.RadiusComponentOrientations.BottomLeftQuadrantSegment, RadiusComponent.RadiusComponentOrientations.BottomRightQuadrantSegment
                            singleQuadrantRadiusCount += 1
                        Case RadiusComponent.RadiusComponentOrientations.TR_TL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.TL_BL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BL_BR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BR_TR_QuadrantSegment
                            doubleQuadrantRadiusCount += 1
                        Case RadiusComponent.RadiusComponentOrientations.TR_TL_BL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.TL_BL_BR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BL_BR_TR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BR_TR_TL_QuadrantSegment
                            tripleQuadrantRadiusCount += 1
                        Case RadiusComponent.RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
                            quadQuadrantRadiusCount += 1
                    End Select

                    If currentRadius.Radius < shortestRadius Then
                        shortestRadius = currentRadius.Radius
                    End If

                    ' minimumRadius keeps the smallest radius for the major/minor comparison after
                    ' the loop. For example, radii 2, 3 and 2 leave it at 2 and longestRadius at
                    ' 3.
                    If currentRadius.Radius < minimumRadius Then
                        minimumRadius = currentRadius.Radius
                    End If

                    If currentRadius.Radius > longestRadius Then
                        longestRadius = currentRadius.Radius
                    End If

                    ' Tests the arc against the previous line. A new LineComponent built from that
                    ' line is lengthened by one radius at each end: the end point moves along the
                    ' line's vector sized to the radius, and the start point along the reversed
                    ' vector. If the arc centre then lies on it, the contact counts as
                    ' perpendicular. For example, with radius 2, centre (0,0) and line
                    ' (5,0)→(2,0), the end moves to (0,0), which is the centre.
                    If previousComponent.ComponentType = ComponentTypes.Line Then
                        tempPreviousLine = New LineComponent(CType(previousComponent, LineComponent))
                        previousVector = tempPreviousLine.GetVector
                        previousVector.Magnitude = currentRadius.Radius
                        tempPreviousLine.EndPoint = previousVector.GetDestinationPoint(tempPreviousLine.EndPoint)
                        previousVector.Direction += Math.PI
                        tempPreviousLine.StartPoint = previousVector.GetDestinationPoint(tempPreviousLine.StartPoint)
                        If tempPreviousLine.IsPointOnLine(currentRadius.CenterPoint) Then
                            perpendicularRadiusLineIntersectionCount += 1
                        ElseIf currentRadius.IsLineTangent(CType(previousComponent, LineComponent)) Then
                            flushRadiusLineIntersectionCount += 1
                        End If
                    End If
                    ' The same test is run against the following component, so an arc between two
                    ' lines can add up to two contacts, one per side.
                    If nextComponent.ComponentType = ComponentTypes.Line Then
                        tempNextLine = New LineComponent(CType(nextComponent, LineComponent))
                        nextVector = tempNextLine.GetVector
                        nextVector.Magnitude = currentRadius.Radius
                        tempNextLine.EndPoint = nextVector.GetDestinationPoint(tempNextLine.EndPoint)
                        nextVector.Direction += Math.PI
                        tempNextLine.StartPoint = nextVector.GetDestinationPoint(tempNextLine.StartPoint)
                        If tempNextLine.IsPointOnLine(currentRadius.CenterPoint) Then
                            perpendicularRadiusLineIntersectionCount += 1
                        ElseIf currentRadius.IsLineTangent(CType(nextComponent, LineComponent)) Then
                            flushRadiusLineIntersectionCount += 1
                        End If
                    End If


            End Select

            ' Symmetry search. A component not yet paired is compared with every other component
            ' in the list, including ones at or below 0.001 in length and ones already paired, and
            ' each match adds one pair.
            If Not processedComponents.Contains(currentComponent) Then

                For Each tempProcessComponent In SourceComponents
                    If tempProcessComponent IsNot currentComponent Then
                        vectorsAreEqual = False

                        ' Candidates must match in length within 0.001. Three offsets are then
                        ' built: current start to the other's end, midpoint to midpoint, and
                        ' current end to the other's start. Points that coincide get Direction 0
                        ' instead of a generated vector.
                        If Math.Abs(currentComponent.Length - tempProcessComponent.Length) < 0.001 Then
                            firstVector = New VectorComponent
                            secondVector = New VectorComponent
                            thirdVector = New VectorComponent
                            If SharedLibrary.MathHelpers.PointsAreEqual(currentComponent.StartPoint, tempProcessComponent.EndPoint) Then
                                firstVector.Direction = 0
                            Else
                                firstVector.GenerateFromStartPointEndPoint(currentComponent.StartPoint, tempProcessComponent.EndPoint)
                            End If
                            If SharedLibrary.MathHelpers.PointsAreEqual(currentComponent.MidPoint, tempProcessComponent.MidPoint) Then
                                secondVector.Direction = 0
                            Else
                                secondVector.GenerateFromStartPointEndPoint(currentComponent.MidPoint, tempProcessComponent.MidPoint)
                            End If
                            If SharedLibrary.MathHelpers.PointsAreEqual(currentComponent.EndPoint, tempProcessComponent.StartPoint) Then
                                thirdVector.Direction = 0
                            Else
                                thirdVector.GenerateFromStartPointEndPoint(currentComponent.EndPoint, tempProcessComponent.StartPoint)
                            End If
                            ' A direction within 0.0001 of 2π is the same heading as 0, so it is
                            ' snapped to 0 before the three directions are compared.
                            If Math.Abs(firstVector.AbsoluteDirection - (Math.PI * 2)) < 0.0001 Then
                                firstVector.Direction = 0
                            End If
                            If Math.Abs(secondVector.AbsoluteDirection - (Math.PI * 2)) < 0.0001 Then
                                secondVector.Direction = 0
                            End If
                            If Math.Abs(thirdVector.AbsoluteDirection - (Math.PI * 2)) < 0.0001 Then
                                thirdVector.Direction = 0
                            End If
                            ' A pair is accepted only when all three directions agree within
                            ' 0.0001 and that shared value is 0 or π. Take a rectangle with right
                            ' side (w,0)→(w,h) and left side (0,h)→(0,0). The offsets (w,0)→(0,0),
                            ' (w,h/2)→(0,h/2) and (w,h)→(0,h) all share one horizontal heading, so
                            ' the pair is accepted.
                            If Math.Abs(firstVector.AbsoluteDirection - secondVector.AbsoluteDirection) < 0.0001 AndAlso Math.Abs(firstVector.AbsoluteDirection - thirdVector.AbsoluteDirection) < 0.0001 AndAlso Math.Abs(thirdVector.AbsoluteDirection - secondVector.AbsoluteDirection) < 0.0001 AndAlso (Math.Abs(firstVector.AbsoluteDirection) < 0.0001 Or Math.Abs(firstVector.AbsoluteDirection - Math.PI) < 0.0001) Then
                                vectorsAreEqual = True
                            End If
                        End If

                        If vectorsAreEqual Then

                            ' Both members are recorded as processed, so when the loop later
                            ' reaches the partner it does not search again and count the same pair
                            ' a second time.
                            symmetricalComponentPairCount += 1

                            processedComponents.Add(currentComponent)
                            processedComponents.Add(tempProcessComponent)
                        End If
                    End If
                Next

            End If

            ' Location counts come from each component's own ComponentLocation, not from the
            ' bounding box. The left and right head or sill variants count toward head or sill.
            Select Case currentComponent.ComponentLocation

                Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                    headComponentCount += 1

                Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                    sillComponentCount += 1

                Case ComponentLocations.LeftSide
                    leftSideComponentCount += 1

                Case ComponentLocations.RightSide
                    rightSideComponentCount += 1

            End Select

            End If
        Next

        ' This value is stored as HasShortSide. It is True when some vertical line is shorter than
        ' the full bounds height by more than 0.001. For example, verticals of 3 in a box 5 high
        ' give 3 < 4.999, while verticals of 5 in a box 5 high give False.
        If shortestVertSideLen < Double.MaxValue AndAlso shortestVertSideLen < boundsHeight - 0.001 Then
            horizontalSideLengthsDifferent = True
        End If

        ' This value is stored as HasTallSide. It needs two vertical lengths differing by more
        ' than 0.001, with the longer still below the bounds height by more than 0.001. For
        ' example, verticals 3 and 4 in a box 5 high give True, while 3 and 5 give False.
        If longestVertSideLen > Double.MinValue AndAlso Math.Abs(shortestVertSideLen - longestVertSideLen) > 0.001 AndAlso longestVertSideLen < boundsHeight - 0.001 Then
            verticalSideLengthsDifferent = True
        End If

        ' This value is stored as HasHeadLength. For example, a shortest horizontal line of 4 in a
        ' box 10 wide gives 4 < 9.999 and True, while a single horizontal line spanning the whole
        ' width gives False.
        If shortestHorizSideLen < Double.MaxValue AndAlso shortestHorizSideLen < boundsWidth - 0.001 Then
            headSideLengthsDifferent = True
        End If

        ' True once any arc longer than 0.001 has been seen, because only those reach the branch
        ' that lowers shortestRadius.
        If shortestRadius < Double.MaxValue Then
            hasRadius = True
        End If

        ' Both flags move together and need at least two distinct radii. For example, radii 2 and
        ' 3 set both to True, while four arcs all of radius 2 leave both False.
        If minimumRadius < Double.MaxValue AndAlso longestRadius > Double.MinValue AndAlso Math.Abs(minimumRadius - longestRadius) > 0.001 Then
            hasMinorRadius = True
            hasMajorRadius = True
        End If

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.ComponentCount, SourceComponents.Count)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LineComponentCount, lineComponentCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RadiusComponentCount, radiusComponentCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.VerticalLineCount, verticalLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HorizontalLineCount, horizontalLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SlopedLineCount, slopedLineCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.PositiveVerticalLineCount, positiveVerticalLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeVerticalLineCount, negativeVerticalLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.PositiveHorizontalLineCount, positiveHorizontalLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeHorizontalLineCount, negativeHorizontalLineCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.XPositiveSlopedLineCount, xPositiveSlopedLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.XNegativeSlopedLineCount, xNegativeSlopedLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.YPositiveSlopedLineCount, yPositiveSlopedLineCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.YNegativeSlopedLineCount, yNegativeSlopedLineCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.FirstYSlopedLinePositive, firstSlopedLinePositive)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.PositiveSweepRadiusCount, positiveSweepRadiusCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.NegativeSweepRadiusCount, negativeSweepRadiusCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.MinorArcRadiusCount, minorArcRadiusCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.MajorArcRadiusCount, majorArcRadiusCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SingleQuadrantRadiusCount, singleQuadrantRadiusCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.DoubleQuadrantRadiusCount, doubleQuadrantRadiusCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.TripleQuadrantRadiusCount, tripleQuadrantRadiusCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.QuadQuadrantRadiusCount, quadQuadrantRadiusCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HalfCircleRadiusCount, halfCircleRadiusCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.QuarterCircleRadiusCount, quarterCircleRadiusCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.FlushRadiusLineIntersectionCount, flushRadiusLineIntersectionCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.PerpendicularRadiusLineIntersectionCount, perpendicularRadiusLineIntersectionCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SymmetricalComponentPairCount, symmetricalComponentPairCount)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.LeftSideComponentCount, leftSideComponentCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.RightSideComponentCount, rightSideComponentCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HeadComponentCount, headComponentCount)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.SillComponentCount, sillComponentCount)

        ' The side-length variables are stored under differently named keys:
        ' horizontalSideLengthsDifferent goes to HasShortSide, verticalSideLengthsDifferent to
        ' HasTallSide, and headSideLengthsDifferent to HasHeadLength.
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasShortSide, horizontalSideLengthsDifferent)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasTallSide, verticalSideLengthsDifferent)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasHeadLength, headSideLengthsDifferent)

        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasRadius, hasRadius)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasMajorRadius, hasMajorRadius)
        TargetDefinition.Properties.Add(ShapeDefinitionPropertyTypes.HasMinorRadius, hasMinorRadius)

        ' Returns True on every run that completes. Problems in the input, such as a type tag that
        ' does not match the object in a CType, surface as exceptions rather than as a False
        ' result.
        Return True
    End Function
End Class
