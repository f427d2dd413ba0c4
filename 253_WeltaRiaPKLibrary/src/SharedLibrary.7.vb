' Evaluates size and angle limits for windows, windowsets and glass, and keeps the objects that
' describe those limits in a list. SetStandardType primes a LimitationMetaData: it reads one
' measurement from the window, windowset or glass in oRequiredData, which may be a stored
' dimension, an area or united-inch figure from width and height, a glass size or a pitch angle.
' It records that value with a compare value, a Min or Max direction, a translated display name
' and the object the result should point back to. CalculateLimitation later dispatches on the
' recorded meta type, either comparing the stored values itself or handing the object to a
' caller-supplied delegate. When a general comparison is violated, GenerateStandardLimitation
' turns the stored fields into a Limitations record. LimitationMetaDataList stores these objects
' and passes its MetaLimitationRequiredData to each item it creates, so RequiredData has to be set
' before AddNewItem is called.
Imports WeltaRia
Imports WeltaRia.Data
Imports WeltaRia.VSAPKLibrary
Partial Public Class SharedLibrary
    Inherits VSAPKLibrary
#Region " Limitation Class "
    Partial Public Class LimitationMetaData

#Region " Internal Declares For Standard Limitations "
#End Region

#Region " Data Access Declares "
#End Region


#Region " general limitation "


        ''' <summary>
        ''' Primes this object as a general limitation of the given kind. Each case picks its source
        ''' from oRequiredData and copies the measured value into dGeneralSourceValue. It also keeps
        ''' the object the eventual Limitations will reference, and sets the limitation type, the
        ''' translated display name and the Min or Max direction. Every field assignment sits inside
        ''' a branch that also sets bSuccessful, so a False return leaves all fields exactly as they
        ''' were. That happens when the needed source object or dimension is missing, or when the
        ''' kind has no case here.
        ''' </summary>
        Public Function SetStandardType(ByVal SourceType As StandardLimitations, _
                                        ByVal SourceCompairValue As Double) As Boolean
            ' Doubles as the signal that lets the block after the Select commit the meta type,
            ' standard kind and compare value.
            Dim bSuccessful As Boolean = False
            Select Case SourceType
                ' For frame width a single window takes priority: if SourceWindow is set, the
                ' windowset is never examined. A window lacking a "Frame Width" dimension
                ' therefore makes this return False even when a windowset with an overall width is
                ' present.
                Case StandardLimitations.MinFrameWidth
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Width") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Width")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Width")
                            oGeneralLimitationType = LimitationTypes.Frame
                            ' The display name is fetched by message number through oDataAccess,
                            ' with the English text passed alongside. Both branches use the same
                            ' pair, so window and windowset results are named alike.
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(301, "Min Frame Width")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Width") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Width")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(301, "Min Frame Width")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                ' Same shape as MinFrameWidth; only the message number and the Max direction
                ' differ. Every Min/Max pair below follows this pattern, so a new kind is added by
                ' copying a pair and changing the source, dimension name, message and direction.
                Case StandardLimitations.MaxFrameWidth
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Width") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Width")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Width")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(302, "Max Frame Width")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Width") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Width")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(302, "Max Frame Width")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' Height mirrors width, reading "Frame Height" from a window and "Overall Frame
                ' Height" from a windowset, with the same window-first priority.
                Case StandardLimitations.MinFrameHeight
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Height") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Height")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Height")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(303, "Min Frame Height")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Height") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Height")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(303, "Min Frame Height")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxFrameHeight
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Height") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Height")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Height")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(304, "Max Frame Height")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Height") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Height")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(304, "Max Frame Height")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' From short side through major radius only a window is consulted. With just a
                ' windowset in oRequiredData, these cases return False.
                Case StandardLimitations.MinFrameShortSide
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Short Side") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Short Side")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Short Side")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(305, "Min Frame Short Side")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxFrameShortSide
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Short Side") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Short Side")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Short Side")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(306, "Max Frame Short Side")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' Head length is read exactly as stored, and the result references the dimension
                ' object rather than the window.
                Case StandardLimitations.MinFrameHeadLength
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Head Length") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Head Length")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Head Length")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(307, "Min Frame Head Length")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxFrameHeadLength
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Head Length") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Head Length")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Head Length")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(308, "Max Frame Head Length")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' Radius values are compared in the units they are stored in; only the pitch angle
                ' cases below convert before comparing.
                Case StandardLimitations.MinFrameRadius
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Radius") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Radius")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Radius")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(309, "Min Frame Radius")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxFrameRadius
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Radius") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Radius")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Radius")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(310, "Max Frame Radius")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' Minor and major radius follow the same window-only pattern, differing only in
                ' dimension name and message number.
                Case StandardLimitations.MinFrameMinorRadius
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Minor Radius") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Minor Radius")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Minor Radius")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(311, "Min Frame Minor Radius")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxFrameMinorRadius
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Minor Radius") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Minor Radius")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Minor Radius")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(312, "Max Frame Minor Radius")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                Case StandardLimitations.MinFrameMajorRadius
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Major Radius") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Major Radius")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Major Radius")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(313, "Min Frame Major Radius")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxFrameMajorRadius
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Major Radius") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Major Radius")
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Major Radius")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(314, "Max Frame Major Radius")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' Area is computed from Width and Height through MathHelpers rather than read as a
                ' dimension, so no DimensionExists check gates it. Any window or windowset present
                ' makes this case succeed.
                Case StandardLimitations.MinFrameArea
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateSqFtArea( _
                                    oRequiredData.SourceWindow.Width, oRequiredData.SourceWindow.Height)
                        ' The result points back at the width dimension object, so an area
                        ' violation is linked to that dimension rather than to the window itself.
                        oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Width")
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(315, "Min Frame Area")
                        oGeneralType = GeneralLimitationType.Min
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateSqFtArea( _
                                    oRequiredData.SourceWindowset.Width, oRequiredData.SourceWindowset.Height)
                        ' For a windowset, the reference is the overall width dimension, keeping
                        ' window and windowset area results linked the same way.
                        oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Width")
                        oGeneralLimitationType = LimitationTypes.Windowset
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(315, "Min Frame Area")
                        oGeneralType = GeneralLimitationType.Min
                    End If
                Case StandardLimitations.MaxFrameArea
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateSqFtArea( _
                                    oRequiredData.SourceWindow.Width, oRequiredData.SourceWindow.Height)
                        oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Width")
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(316, "Max Frame Area")
                        oGeneralType = GeneralLimitationType.Max
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateSqFtArea( _
                                    oRequiredData.SourceWindowset.Width, oRequiredData.SourceWindowset.Height)
                        oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Width")
                        oGeneralLimitationType = LimitationTypes.Windowset
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(316, "Max Frame Area")
                        oGeneralType = GeneralLimitationType.Max
                    End If
                ' United-inch figures also come from Width and Height via MathHelpers. Here the
                ' reference is the window or windowset object itself, not one of its dimensions.
                Case StandardLimitations.MinFrameUI
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateUnitedInch(oRequiredData.SourceWindow.Width, oRequiredData.SourceWindow.Height)
                        oGeneralSourceObject = oRequiredData.SourceWindow
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(317, "Min Frame UI")
                        oGeneralType = GeneralLimitationType.Min
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateUnitedInch(oRequiredData.SourceWindowset.Width, oRequiredData.SourceWindowset.Height)
                        oGeneralSourceObject = oRequiredData.SourceWindowset
                        oGeneralLimitationType = LimitationTypes.Windowset
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(317, "Min Frame UI")
                        oGeneralType = GeneralLimitationType.Min
                    End If
                ' Mirrors MinFrameUI with the Max direction and its own message number.
                Case StandardLimitations.MaxFrameUI
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateUnitedInch(oRequiredData.SourceWindow.Width, oRequiredData.SourceWindow.Height)
                        oGeneralSourceObject = oRequiredData.SourceWindow
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(318, "Max Frame UI")
                        oGeneralType = GeneralLimitationType.Max
                    ElseIf oRequiredData.SourceWindowset IsNot Nothing Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateUnitedInch(oRequiredData.SourceWindowset.Width, oRequiredData.SourceWindowset.Height)
                        oGeneralSourceObject = oRequiredData.SourceWindowset
                        oGeneralLimitationType = LimitationTypes.Windowset
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(318, "Max Frame UI")
                        oGeneralType = GeneralLimitationType.Max
                    End If
                ' Glass kinds need SourceGlass and read its Width or Height directly with no
                ' dimension lookup. The result is tagged as a Frame limitation and references the
                ' glass object.
                Case StandardLimitations.MinGlassWidth
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = oRequiredData.SourceGlass.Width
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(319, "Min Glass Width")
                        oGeneralType = GeneralLimitationType.Min
                    End If
                Case StandardLimitations.MaxGlassWidth
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = oRequiredData.SourceGlass.Width
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(320, "Max Glass Width")
                        oGeneralType = GeneralLimitationType.Max
                    End If
                ' Glass height follows the glass width pattern, reading Height instead.
                Case StandardLimitations.MinGlassHeight
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = oRequiredData.SourceGlass.Height
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(321, "Min Glass Height")
                        oGeneralType = GeneralLimitationType.Min
                    End If
                Case StandardLimitations.MaxGlassHeight
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = oRequiredData.SourceGlass.Height
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(322, "Max Glass Height")
                        oGeneralType = GeneralLimitationType.Max
                    End If
                ' Glass area uses the same MathHelpers area calculation as frame area, fed with
                ' the glass width and height.
                Case StandardLimitations.MinGlassArea
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateSqFtArea( _
                                    oRequiredData.SourceGlass.Width, oRequiredData.SourceGlass.Height)
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(323, "Min Glass Area")
                        oGeneralType = GeneralLimitationType.Min
                    End If
                Case StandardLimitations.MaxGlassArea
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateSqFtArea( _
                                    oRequiredData.SourceGlass.Width, oRequiredData.SourceGlass.Height)
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(324, "Max Glass Area")
                        oGeneralType = GeneralLimitationType.Max
                    End If
                ' Glass united-inch figures use the same MathHelpers call as the frame UI kinds,
                ' fed with the glass width and height.
                Case StandardLimitations.MinGlassUI
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateUnitedInch( _
                                    oRequiredData.SourceGlass.Width, oRequiredData.SourceGlass.Height)
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(325, "Min Glass UI")
                        oGeneralType = GeneralLimitationType.Min
                    End If
                Case StandardLimitations.MaxGlassUI
                    If Not IsNothing(oRequiredData.SourceGlass) Then
                        bSuccessful = True
                        dGeneralSourceValue = MathHelpers.CalculateUnitedInch( _
                                    oRequiredData.SourceGlass.Width, oRequiredData.SourceGlass.Height)
                        oGeneralSourceObject = oRequiredData.SourceGlass
                        oGeneralLimitationType = LimitationTypes.Frame
                        sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(326, "Max Glass UI")
                        oGeneralType = GeneralLimitationType.Max
                    End If
                ' The overall windowset kinds consult only SourceWindowset and ignore any
                ' SourceWindow. This differs from the frame width and height kinds, which prefer
                ' the window when both are present.
                Case StandardLimitations.MinOverallWindowsetWidth
                    If Not IsNothing(oRequiredData.SourceWindowset) Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Width") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Width")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(327, "Min Overall Windowset Width")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxOverallWindowsetWidth
                    If Not IsNothing(oRequiredData.SourceWindowset) Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Width") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Width")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(328, "Max Overall Windowset Width")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' Overall height mirrors overall width, reading "Overall Frame Height".
                Case StandardLimitations.MinOverallWindowsetHeight
                    If Not IsNothing(oRequiredData.SourceWindowset) Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Height") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Height")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(329, "Min Overall Windowset Height")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                Case StandardLimitations.MaxOverallWindowsetHeight
                    If Not IsNothing(oRequiredData.SourceWindowset) Then
                        If oRequiredData.SourceWindowset.Dimensions.DimensionExists("Overall Frame Height") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
                            oGeneralSourceObject = oRequiredData.SourceWindowset.Dimensions("Overall Frame Height")
                            oGeneralLimitationType = LimitationTypes.Windowset
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(330, "Max Overall Windowset Height")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
                ' The stored dimension is converted before comparison, so SourceCompairValue must
                ' be given in degrees. For example, a stored 0.5236 becomes about 30, which a
                ' minimum of 45 would then flag.
                Case StandardLimitations.MinFramePitchAngle
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Pitch Angle") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Pitch Angle")
                            ' Convert radians to Degrees - most times angles are handled as Degrees, not Radians
                            dGeneralSourceValue = dGeneralSourceValue * (180.0F / Math.PI)
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Pitch Angle")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(331, "Min Frame Pitch Angle")
                            oGeneralType = GeneralLimitationType.Min
                        End If
                    End If
                ' Uses the same conversion as MinFramePitchAngle; both cases must keep it so Min
                ' and Max compare in the same unit.
                Case StandardLimitations.MaxFramePitchAngle
                    If Not IsNothing(oRequiredData.SourceWindow) Then
                        If oRequiredData.SourceWindow.Dimensions.DimensionExists("Frame Pitch Angle") Then
                            bSuccessful = True
                            dGeneralSourceValue = oRequiredData.SourceWindow.Dimensions.GetDimensionValue("Frame Pitch Angle")
                            ' Convert radians to Degrees - most times angles are handled as Degrees, not Radians
                            dGeneralSourceValue = dGeneralSourceValue * (180.0F / Math.PI)
                            oGeneralSourceObject = oRequiredData.SourceWindow.Dimensions("Frame Pitch Angle")
                            oGeneralLimitationType = LimitationTypes.Frame
                            sGeneralSourceName = oDataAccess.GetStandardPKMessageTranslation(332, "Max Frame Pitch Angle")
                            oGeneralType = GeneralLimitationType.Max
                        End If
                    End If
            End Select
            ' Committing these only on success lets a caller test the return value and drop the
            ' object without it ever being marked General.
            If bSuccessful Then
                oType = MetaLimitationTypes.General
                oStandardType = SourceType
                dGeneralCompairValue = SourceCompairValue
            End If
            Return bSuccessful
        End Function
        Public Function SetSubUnitStandardType(ByVal SourceWindow As AWindow, ByVal SourceType As StandardLimitations, _
                                               ByVal SourceCompairValue As Double) As Boolean
            Dim bSuccessful As Boolean = False
            Select Case SourceType
                Case StandardLimitations.MinSubUnitOverallHeight
                Case StandardLimitations.MaxSubUnitOverallHeight
                Case StandardLimitations.MinSubUnitFrameWidth
                Case StandardLimitations.MaxSubUnitFrameWidth
                Case StandardLimitations.MinSubUnitHeight
                Case StandardLimitations.MaxSubUnitHeight
                Case StandardLimitations.MinSubUnitSashWidth
                Case StandardLimitations.MaxSubUnitSashWidth
                Case StandardLimitations.MinSubUnitSashOverlap
                Case StandardLimitations.MaxSubUnitSashOverlap
                Case StandardLimitations.MinSubUnitMullionWidth
                Case StandardLimitations.MaxSubUnitMullionWidth
                Case StandardLimitations.MinSubUnitTransomWidth
                Case StandardLimitations.MaxSubUnitTransomWidth
            End Select
            If bSuccessful Then
                oType = MetaLimitationTypes.General
                oStandardType = SourceType
                dGeneralCompairValue = SourceCompairValue
            End If
            Return bSuccessful
        End Function
        ''' <summary>
        ''' Entry point for evaluation. ReturnLimitation is first replaced by a fresh empty
        ''' Limitations, so callers always receive an object, even when no violation is found. A
        ''' meta type other than General or Custom runs off the end of the function and returns the
        ''' Boolean default, False.
        ''' </summary>
        Public Function CalculateLimitation(ByRef ReturnLimitation As Limitations, _
                                            ByVal CalcCustomMethod As CalculateCustomLimitationHandler) As Boolean
            ReturnLimitation = New Limitations
            Select Case oType
                Case MetaLimitationTypes.General
                    ' The general path overwrites ReturnLimitation only when the stored comparison
                    ' fails.
                    Return CalculateGeneralLimitation(ReturnLimitation)
                Case MetaLimitationTypes.Custom
                    ' The custom path passes the caller's delegate through unchanged; the delegate
                    ' decides both the result and what ReturnLimitation holds.
                    Return CalculateCustomLimitation(ReturnLimitation, CalcCustomMethod)
            End Select
        End Function
        ''' <summary>
        ''' Builds the violation record from the fields SetStandardType filled, plus the limitation
        ''' level already held on this object. With sName "Sash A", source name "Min Frame Width"
        ''' and compare value 24, the fallback template gives "Sash A -  Min Frame Width cannot be
        ''' less than 24". The doubled space comes from the separator plus the template's own space.
        ''' </summary>
        Public Function GenerateStandardLimitation() As Limitations
            Dim rtnLimitation As New Limitations()
            rtnLimitation.LimitationLevel = oGeneralLimitationLevel
            rtnLimitation.LimitationType = oGeneralLimitationType
            ' A direction other than Min or Max leaves Message unset, while level, type and
            ' reference are still filled.
            Select Case oGeneralType
                Case GeneralLimitationType.Min
                    ' IIf evaluates all of its arguments, so sName must not be Nothing. An empty
                    ' sName gives a message that starts with a space before the source name. The
                    ' compare value is turned to text with the current culture, so 24.5 may print
                    ' as 24,5.
                    rtnLimitation.Message = String.Format(oDataAccess.GetStandardPKMessageTranslation(341, "{0} {1} cannot be less than {2}"), _
                                                IIf(sName.Length > 0, sName & " - ", ""), sGeneralSourceName, dGeneralCompairValue.ToString())
                Case GeneralLimitationType.Max
                    rtnLimitation.Message = String.Format(oDataAccess.GetStandardPKMessageTranslation(342, "{0} {1} cannot be greater than {2}"), _
                                                IIf(sName.Length > 0, sName & " - ", ""), sGeneralSourceName, dGeneralCompairValue.ToString())
            End Select
            ' Callers use this reference to reach the dimension, window, windowset or glass that
            ' caused the violation. It is Nothing if SetStandardType never succeeded.
            rtnLimitation.ReferenceToSource = oGeneralSourceObject
            Return rtnLimitation
        End Function
        '************************************************************************************************************
        'CalculateGeneralLimitation
        '   Determines if this meta limitation resulted in a violation of the limitation.  This is especially useful
        '       when the run-time values are known at the time of configuration - therefore we do not need to create
        '       a custom limitation solely to recheck the limitation constraints later.  
        '   This function will create a new Limitation object (ReturnLimitation) with the violation data.
        '           If no violation (limitation) occured, no object is populated and the function returns false
        Public Function IsValidGeneralLimitation() As Boolean
            ' Gatekeeper for the built-in comparison: only a General object whose source value and
            ' compare value are both positive gets checked. A compare value of 0, or a measurement
            ' read as 0, switches the check off instead of flagging every unit. For example,
            ' source 36 with compare 0 returns False, so no limitation is produced.
            Select Case oType
                Case MetaLimitationTypes.General
                    If dGeneralSourceValue > 0 AndAlso dGeneralCompairValue > 0 Then Return True
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Compares the stored values only after IsValidGeneralLimitation passes. A Min is violated
        ''' when the source is strictly below the compare value, and a Max when it is strictly
        ''' above; equal values pass both. For example, a Min with source 20 and compare 24 returns
        ''' True with a generated Limitations, while source 24 returns False.
        ''' </summary>
        Private Function CalculateGeneralLimitation(ByRef ReturnLimitation As Limitations) As Boolean
            Dim bLimitationExists As Boolean = False
            If IsValidGeneralLimitation() Then
                Select Case oGeneralType
                    Case GeneralLimitationType.Min
                        If dGeneralSourceValue < dGeneralCompairValue Then
                            bLimitationExists = True

                            ReturnLimitation = GenerateStandardLimitation()
                        End If
                    Case GeneralLimitationType.Max
                        If dGeneralSourceValue > dGeneralCompairValue Then
                            bLimitationExists = True
                            ReturnLimitation = GenerateStandardLimitation()
                        End If
                End Select
            End If
            ' When False, ReturnLimitation still holds what the caller passed in, which from
            ' CalculateLimitation is the fresh empty object.
            Return bLimitationExists
        End Function
#End Region

        ''' <summary>
        ''' Hands this object and the ByRef result to the caller's delegate, and the delegate's
        ''' Boolean becomes the result. A delegate of Nothing raises NullReferenceException on
        ''' Invoke.
        ''' </summary>
        Private Function CalculateCustomLimitation(ByRef ReturnLimitation As Limitations, ByVal CalcCustomMethod As CalculateCustomLimitationHandler) As Boolean
            Return CalcCustomMethod.Invoke(Me, ReturnLimitation)
        End Function

        ''' <summary>
        ''' Signature for custom checks. The handler reads what it needs from the meta object and
        ''' may fill or replace ReturnLimitation. To match the general path, it should return True
        ''' and fill ReturnLimitation only when it finds a violation.
        ''' </summary>
        Public Delegate Function CalculateCustomLimitationHandler(ByVal SourceMetaLimitation As SharedLibrary.LimitationMetaData, _
                                                                  ByRef ReturnLimitation As Limitations) As Boolean

    End Class

    Partial Public Class LimitationMetaDataList
        Implements IList(Of SharedLibrary.LimitationMetaData)
        ''' <summary>
        ''' Untyped ArrayList storage. Items enter through the typed members, and GetEnumerator
        ''' filters by type on the way out.
        ''' </summary>
        Private InnerList As New System.Collections.ArrayList
        ''' <summary>
        ''' Context given to every item that AddNewItem creates; it is Nothing until RequiredData is
        ''' assigned.
        ''' </summary>
        Private oRequiredData As MetaLimitationRequiredData = Nothing

        ''' <summary>
        ''' Creates an item whose constructor receives the current RequiredData, then appends it
        ''' through Add. The value is passed at creation, so set RequiredData first. Reassigning it
        ''' later does not change what earlier items were given.
        ''' </summary>
        Public Function AddNewItem() As LimitationMetaData
            Dim oMetaLimitation As New SharedLibrary.LimitationMetaData(oRequiredData)
            Add(oMetaLimitation)
            Return oMetaLimitation
        End Function
        ''' <summary>
        ''' Changing this affects only items created afterwards by AddNewItem; items already in the
        ''' list are not touched.
        ''' </summary>
        Public Property RequiredData() As SharedLibrary.MetaLimitationRequiredData
            Get
                Return oRequiredData
            End Get
            Set(ByVal value As SharedLibrary.MetaLimitationRequiredData)
                oRequiredData = value
            End Set
        End Property

        ''' <summary>
        ''' Appends without touching the item's required data, so items built elsewhere keep the
        ''' context they were constructed with. Duplicates and Nothing are accepted as they are.
        ''' </summary>
        Public Sub Add(item As LimitationMetaData) Implements ICollection(Of LimitationMetaData).Add

            InnerList.Add(item)
        End Sub

        Public Sub Clear() Implements ICollection(Of LimitationMetaData).Clear
            InnerList.Clear()
        End Sub

        ''' <summary>
        ''' ArrayList.Contains matches entries with Equals against each stored entry.
        ''' </summary>
        Public Function Contains(item As LimitationMetaData) As Boolean Implements ICollection(Of LimitationMetaData).Contains
            Return InnerList.Contains(item)
        End Function

        ''' <summary>
        ''' ArrayList.CopyTo copies in list order into the typed array. It throws if the array has
        ''' too little room from arrayIndex onward.
        ''' </summary>
        Public Sub CopyTo(array() As LimitationMetaData, arrayIndex As Integer) Implements ICollection(Of LimitationMetaData).CopyTo
            InnerList.CopyTo(array, arrayIndex)

        End Sub

        ''' <summary>
        ''' Counts every stored entry, including any Nothing entries that enumeration skips.
        ''' </summary>
        Public ReadOnly Property Count As Integer Implements ICollection(Of LimitationMetaData).Count
            Get
                Return InnerList.Count
            End Get
        End Property

        ''' <summary>
        ''' A plain New ArrayList is not read-only, so this reports False.
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of LimitationMetaData).IsReadOnly
            Get
                Return InnerList.IsReadOnly
            End Get
        End Property

        ''' <summary>
        ''' ArrayList.Remove does nothing when the item is absent, so Contains is checked first to
        ''' produce ICollection's found/not-found result. Only the first matching entry is removed,
        ''' so a duplicate added twice stays once.
        ''' </summary>
        Public Function Remove(item As LimitationMetaData) As Boolean Implements ICollection(Of LimitationMetaData).Remove
            Dim bFound As Boolean = InnerList.Contains(item)
            InnerList.Remove(item)
            Return bFound
        End Function

        ''' <summary>
        ''' OfType yields only entries that are LimitationMetaData, skipping Nothing. If Nothing was
        ''' added, enumeration can therefore return fewer items than Count.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of LimitationMetaData) Implements IEnumerable(Of LimitationMetaData).GetEnumerator
            Return InnerList.OfType(Of LimitationMetaData)().GetEnumerator
        End Function


        ''' <summary>
        ''' Returns the first matching position, or -1 when the item is absent.
        ''' </summary>
        Public Function IndexOf(item As LimitationMetaData) As Integer Implements IList(Of LimitationMetaData).IndexOf
            Return InnerList.IndexOf(item)
        End Function

        ''' <summary>
        ''' The index may range from 0 to Count, where Count appends. Anything outside that range
        ''' throws ArgumentOutOfRangeException, and later entries shift up by one.
        ''' </summary>
        Public Sub Insert(index As Integer, item As LimitationMetaData) Implements IList(Of LimitationMetaData).Insert
            InnerList.Insert(index, item)
        End Sub


    End Class
#End Region


End Class
