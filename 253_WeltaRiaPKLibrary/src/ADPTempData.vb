' Holds a snapshot of an advanced drawing parametric's shape, facing, fill, assignments,
' dimensions and switches in public fields, which CopyFromExisting(ADPTempData) reads back.
' Nothing here fills or checks the fields; whoever builds the snapshot sets them.
Imports DorroTo.RenderControl.Primes

''' <summary>
''' A copy of an advanced drawing parametric's own values, as AAdvacnedDrawingParametric.CopyFromExisting(ADPTempData) reads
''' them back.
''' </summary>
Public Class ADPTempData
    Public ShapeLookupList As TwoDimensionalShapeMetadataLists
    Public SubUnitCreationAttributes As ADPSubUnitCreationAttributes
    Public OriginalShape As ExtendedShapes
    Public oShape As ExtendedShapes
    Public oFacing As FacingTypes
    Public oGeneralOrientation As GeneralOrientations
    Public oFillStyle As PrimeFill
    Public oAssignedOffsetSettings As OffsetSettings
    Public oAssignedWindow As AWindow
    Public oAssignedWindowset As AWindowset
    Public oID As Guid
    Public dStartX, dStartY, dHeadLength, dHorizontalDistance, dVerticalFaceDimension, dHorizontalFaceDimension As Double
    Public dInsideFaceDimension, dXAxis, dYAxis, dPitchAngle, dSubMinorAxis, dSubMajorAxis As Double
    ''' <summary>
    ''' Boolean fields not set before CopyFromExisting reads them come back False, and Double fields
    ''' come back 0.
    ''' </summary>
    Public bAddReportingLayers, bSyncingEnabled, bInvalidOffsettedShape, bAutoCalculateShape, bHoldSize, bHoldLocation As Boolean
    Public bDrawParametric, bAutoGenerateComponents, bCloseShape As Boolean
End Class
