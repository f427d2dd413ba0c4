#Region " Imports "
Imports System.Text
Imports ZALDETIA.CommonLibrary.GeneralTools
Imports ZALDETIA.CommonLibrary.RectangleTools
Imports System.Math

Imports wcl = ZALDETIA.WindowClassLibrary
Imports ZALDETIA.WindowClassLibrary.ADPGeometryTools
Imports ZALDETIA.WindowClassLibrary.ADPDimensionTools
Imports System.Linq
Imports ZALDETIA.WindowClassLibrary.RectangleTools
Imports ZALDETIA.WindowClassLibrary.GeneralTools
Imports ZALDETIA.WindowClassLibrary.DrawingTools
Imports System.Globalization
#End Region
Partial Public MustInherit Class AAdvacnedDrawingParametric
  Inherits ASerializableADP
  Implements IAdvancedDrawingParametric, ComponentModel.INotifyPropertyChanged


#Region " Methods "

#Region "Compatibility"

  ''' <summary>
  ''' Determines if the shape specified and the components assigned to it create the shape
  ''' specified
  ''' </summary>
  ''' <returns>Returns true if the component list is valid.</returns>
  ''' <remarks>This should be called before <c>GetShapePoints</c> or <c>UpdateGeometryBounds</c></remarks>
  Protected Overridable Function AreShapeComponentsValid() As Boolean
    ' A shape other than NotSpecified must be closed before any sweep or size rule is checked.
    ' NotSpecified skips this test and, matching none of the cases below, always returns True.
    If Shape <> ExtendedShapes.NotSpecified AndAlso Not IsClosedShape() Then Return False

    ' The shape groups below overlap, so a shape listed in more than one group must pass every
    ' group's rule. For example, HalfRound is here and in the half-turn group, so its arcs need
    ' a sweep that is not positive and no larger in size than about π.
    Select Case Shape
      Case ExtendedShapes.HalfRound,
               ExtendedShapes.GothicEyebrow,
               ExtendedShapes.ExtendedEllipse,
               ExtendedShapes.ExtendedEyebrow,
               ExtendedShapes.ExtendedGothicEyebrow,
               ExtendedShapes.ExtendedHalfRound,
               ExtendedShapes.Ellipse,
               ExtendedShapes.Eyebrow,
               ExtendedShapes.ExtendedAsymmetricalEyebrow,
               ExtendedShapes.QuarterEyebrow,
               ExtendedShapes.QuarterEllipse,
               ExtendedShapes.ExtendedQuarterEllipse,
               ExtendedShapes.QuarterRound,
               ExtendedShapes.ExtendedQuarterEyebrow,
               ExtendedShapes.ExtendedQuarterRound,
               ExtendedShapes.FullOval

        For Each oComp As IComponent In Components
          ' For these shapes any radius with a positive sweep fails at once, so only zero or
          ' negative sweeps get past this group. The later groups then limit only the size of
          ' the sweep.
          If oComp.ComponentType = ComponentTypes.Radius AndAlso CType(oComp, RadiusComponent).SweepAngle > 0 Then Return False
        Next
    End Select

    'Now the 180 degree since they make shapes like the ExtendedEyebrow and paradigm won't throw but a point to the bound points...
    'I also know things like eyebrows need the arc to end with 90 degree since...
    'if not...the arc is indeterminate!

    '2009.07.02 TFS 1308 - Even, if it's ExtendedEyebrow...the components of the paradigm shapes WILL come back true...
    '  not saying everything is OK...Paradigm just draws nothing.  So, how do we "AreComponentsValid" on something
    '  that is indeterminate??  This is a geometry problem...NOT a draw problem...just saying....

    Select Case Shape
      ' These shapes allow each arc to turn at most half a circle.
      Case ExtendedShapes.HalfRound,
               ExtendedShapes.ExtendedHalfRound, 'ExtendedHalfRound is just HalfRound but with an extension off the Straight end
               ExtendedShapes.Eyebrow,
               ExtendedShapes.ExtendedEyebrow,
               ExtendedShapes.ExtendedAsymmetricalEyebrow,
               ExtendedShapes.Ellipse,
               ExtendedShapes.ExtendedEllipse,
               ExtendedShapes.ExtendedGothicEyebrow, ' ExtendedGothic is just extended horizontally...NOT vertically...so no getting under the radius sweep angle.
               ExtendedShapes.FullOval,
               ExtendedShapes.GothicEyebrow

        For Each oComp As IComponent In Components
          ' The limit 3.1416926535897933 is about 0.0001 above π, so an arc whose sweep is
          ' exactly π, give or take rounding, still passes.
          If oComp.ComponentType = ComponentTypes.Radius AndAlso Abs(CType(oComp, RadiusComponent).SweepAngle) > 3.1416926535897933 Then Return False
        Next
    End Select

    'Finally, the 90 degrees
    Select Case Shape
      ' These shapes allow each arc to turn at most a quarter circle.
      Case ExtendedShapes.QuarterRound,
          ExtendedShapes.ExtendedQuarterRound,
          ExtendedShapes.ExtendedQuarterEyebrow,
          ExtendedShapes.QuarterEyebrow,
          ExtendedShapes.QuarterEllipse,
          ExtendedShapes.ExtendedQuarterEllipse
        For Each oComp As IComponent In Components
          ' The limit 1.5708963267948965 is about 0.0001 above π/2, so an exact quarter sweep
          ' still passes.
          If oComp.ComponentType = ComponentTypes.Radius AndAlso Abs(CType(oComp, RadiusComponent).SweepAngle) > 1.5708963267948965 Then Return False
        Next
    End Select

    'Now, the PARALLEL shapes...these a radius  that ends early and has it's bounds and origin changed
    'so as to "move" the bound point to "start" the linear component
    'in other words, the LINE of the RADIUS start point top bound point
    'the radius POINT is midway along the LINE
    'the radius is 2x of the LINE length
    '*************************************************************
    'options are also the "full" line parallel point start to end OR since the radius needs to clearly contain the top...we actually only have to go to the center
    'of the linear component = the radius center point.
    Dim dLineMinX, dLineMinY As Double,
      dLineMaxX, dLineMaxY As Double

    ' For these shapes the combined extent of all lines and arcs must match Width and Height.
    ' Other shapes are not size-checked here.
    Select Case Shape
      Case ExtendedShapes.QuarterEyebrow,
          ExtendedShapes.GothicEyebrow,
          ExtendedShapes.ExtendedQuarterEyebrow,
          ExtendedShapes.ExtendedGothicEyebrow
        'Strange one here...if I'm analyzing these parallel shapes...I'm ACTUALLY going to be
        'calculating the parallel linear length of a generic component series just the same
        'WITHOUT understanding it is going to be hidden by the radius
        'I can just go with the UPDATEGEOMETRY answer since IF that ends up messing with a hidden parallel component
        'there must be a problem anyway.
        dLineMinX = Double.MaxValue
        ' The extremes are seeded so the first point seen replaces them. With no Line or Radius
        ' components the spans work out to -Infinity, which fails the size test, so an empty
        ' list is never valid for these shapes.
        dLineMinY = Double.MaxValue
        dLineMaxX = Double.MinValue
        dLineMaxY = Double.MinValue
        For Each oComp As IComponent In Components
          Select Case oComp.ComponentType
            Case ComponentTypes.Line
              Dim oLine As LineComponent = CType(oComp, LineComponent)

              If oComp.StartPoint.X < dLineMinX Then
                dLineMinX = oComp.StartPoint.X
              End If
              If oComp.EndPoint.X < dLineMinX Then dLineMinX = oComp.EndPoint.X

              If oComp.StartPoint.Y < dLineMinY Then
                dLineMinY = oComp.StartPoint.Y
              End If
              If oComp.EndPoint.Y < dLineMinY Then dLineMinY = oComp.EndPoint.Y

              If oComp.StartPoint.X > dLineMaxX Then
                dLineMaxX = oComp.StartPoint.X
              End If
              If oComp.EndPoint.X > dLineMaxX Then dLineMaxX = oComp.EndPoint.X

              If oComp.StartPoint.Y > dLineMaxY Then
                dLineMaxY = oComp.StartPoint.Y
              End If
              If oComp.EndPoint.Y > dLineMaxY Then dLineMaxY = oComp.EndPoint.Y
            Case ComponentTypes.Radius
              Dim oRad As RadiusComponent = CType(oComp, RadiusComponent)

              ' Arcs use their bounds instead of their end points because an arc can bulge past
              ' its ends. Bottom is taken as the smaller Y and Top as the larger.
              Dim loBnds As BoundsD = oRad.GetBounds
              If loBnds.Left < dLineMinX Then dLineMinX = loBnds.Left
              If loBnds.Bottom < dLineMinY Then dLineMinY = loBnds.Bottom
              If loBnds.Right > dLineMaxX Then dLineMaxX = loBnds.Right
              If loBnds.Top > dLineMaxY Then dLineMaxY = loBnds.Top

          End Select
        Next

        ' The tolerance is 0.001 in drawing units. For example, a span of 36.0004 against a
        ' Height of 36 passes, while 36.002 fails.
        If Abs(dLineMaxY - dLineMinY - Height) > 1 / 1000 Then Return False
        If Abs(dLineMaxX - dLineMinX - Width) > 1 / 1000 Then Return False
    End Select
    Return True

  End Function

  ''' <summary>
  ''' Serializes an ADP to XML string
  ''' </summary>
  ''' <param name="ForStandard">Only the data that is Standard should be serialized</param>
  ''' <param name="ForHashCode">The hash code is to generate a unique key for this object. This can be used in making a unique key for a dictionary in which this object will be stored in.</param>
  ''' <returns></returns>
  ''' <remarks>Some data isn't properly serialized in that there may be references to other ADP's or PrimaryKey's that may not exist impacting the deserialization.</remarks>
  Public Overrides Function GetSerialization(ForStandard As Boolean, ForHashCode As Boolean) As String

    ' Only values that differ from a newly built GeneralShapeParametric are written. A loader
    ' must start from those same defaults, so changing a default in that class changes what
    ' every stored string means.
    Dim sbSerialization As New StringBuilder
    Dim xXMLWriterSettings = CommonLibrary.XmlSettingHelper.GetSettings
    Dim xSerializationWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sbSerialization, xXMLWriterSettings)
    ' A fresh comparison instance is built on each call. Every default-compared value below is
    ' measured against GeneralShapeParametric's defaults, even when this object is another
    ' subclass.
    Dim oCompareADP As New GeneralShapeParametric

    Dim oType As System.Type = Me.GetType()

    ' Use this when using XmlWriter 
    xSerializationWriter.WriteStartElement("ADP")
    ' GetADPFromSerialization chooses the concrete class from Type. When Type is not one of its
    ' listed cases, it falls back to ClassName, so both attributes must stay on the root
    ' element.
    xSerializationWriter.WriteAttributeString("Type", CInt(Type).ToString)
    xSerializationWriter.WriteAttributeString("ClassName", oType.FullName)

    xSerializationWriter.WriteStartElement("ID", Nothing)
    ' The ID is always written, even when it matches the default. This lets the object be found
    ' again after loading.
    xSerializationWriter.WriteAttributeString(SerializationAttributeValue, oID.ToString)
    xSerializationWriter.WriteEndElement()

    If Not oAssignedWindow Is Nothing Then
      xSerializationWriter.WriteStartElement("AssignedWindowID", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, oAssignedWindow.BackendID.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If Not oAssignedWindowset Is Nothing Then
      xSerializationWriter.WriteStartElement("AssignedWindowsetID", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, oAssignedWindowset.BackendID.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If Not oAssignedMull Is Nothing Then
      xSerializationWriter.WriteStartElement("AssignedMullID", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, oAssignedMull.MullID.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If oShape <> oCompareADP.oShape Then
      xSerializationWriter.WriteStartElement("Shape", Nothing)
      ' Enums are stored as their integer values, so renumbering ExtendedShapes or the other
      ' enums written this way changes the meaning of saved data.
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, CInt(oShape).ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If oOriginalShape <> oCompareADP.oOriginalShape Then
      xSerializationWriter.WriteStartElement("OriginalShape", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, CInt(oOriginalShape).ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If oFacing <> oCompareADP.oFacing Then
      xSerializationWriter.WriteStartElement("Facing", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, CInt(oFacing).ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If dStartX <> oCompareADP.dStartX Then
      xSerializationWriter.WriteStartElement("StartX", Nothing)
      ' Numbers use the invariant culture so the decimal separator does not depend on the
      ' machine's regional settings when the XML is read back.
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dStartX.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dStartY <> oCompareADP.dStartY Then
      xSerializationWriter.WriteStartElement("StartY", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dStartY.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If


    If dWidth <> oCompareADP.dWidth Then
      xSerializationWriter.WriteStartElement("Width", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dWidth.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dHeight <> oCompareADP.dHeight Then
      xSerializationWriter.WriteStartElement("Height", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dHeight.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dHeadLength <> oCompareADP.dHeadLength Then
      xSerializationWriter.WriteStartElement("HeadLength", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dHeadLength.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dShortSide <> oCompareADP.dShortSide Then
      xSerializationWriter.WriteStartElement("ShortSide", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dShortSide.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dTallSide <> oCompareADP.dTallSide Then
      xSerializationWriter.WriteStartElement("TallSide", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dTallSide.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dRadius <> oCompareADP.dRadius Then
      xSerializationWriter.WriteStartElement("Radius", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dRadius.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dMinorRadius <> oCompareADP.dMinorRadius Then
      xSerializationWriter.WriteStartElement("MinorRadius", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dMinorRadius.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dMajorRadius <> oCompareADP.dMajorRadius Then
      xSerializationWriter.WriteStartElement("MajorRadius", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dMajorRadius.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dHorizontalDistance <> oCompareADP.dHorizontalDistance Then
      xSerializationWriter.WriteStartElement("HorizontalDistance", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dHorizontalDistance.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dVerticalFaceDimension <> oCompareADP.dVerticalFaceDimension Then
      xSerializationWriter.WriteStartElement("VerticalFaceDimension", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dVerticalFaceDimension.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dHorizontalFaceDimension <> oCompareADP.dHorizontalFaceDimension Then
      xSerializationWriter.WriteStartElement("HorizontalFaceDimension", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dHorizontalFaceDimension.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dInsideFaceDimension <> oCompareADP.dInsideFaceDimension Then
      xSerializationWriter.WriteStartElement("InsideFaceDimension", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dInsideFaceDimension.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dXAxis <> oCompareADP.dXAxis Then
      xSerializationWriter.WriteStartElement("XAxis", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dXAxis.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dYAxis <> oCompareADP.dYAxis Then
      xSerializationWriter.WriteStartElement("YAxis", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dYAxis.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dPitchAngle <> oCompareADP.dPitchAngle Then
      xSerializationWriter.WriteStartElement("PitchAngle", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dPitchAngle.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dSubMajorAxis <> oCompareADP.dSubMajorAxis Then
      xSerializationWriter.WriteStartElement("SubMajorAxis", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dSubMajorAxis.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If dSubMinorAxis <> oCompareADP.dSubMinorAxis Then
      xSerializationWriter.WriteStartElement("SubMinorAxis", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, dSubMinorAxis.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If oGeneralOrientation <> oCompareADP.oGeneralOrientation Then
      xSerializationWriter.WriteStartElement("GeneralOrientation", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, CInt(oGeneralOrientation).ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If bAutoCalculateShape <> oCompareADP.bAutoCalculateShape Then
      xSerializationWriter.WriteStartElement("AutoCalculateShape", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bAutoCalculateShape.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If bHoldSize <> oCompareADP.bHoldSize Then
      xSerializationWriter.WriteStartElement("HoldSize", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bHoldSize.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If bHoldLocation <> oCompareADP.bHoldLocation Then
      xSerializationWriter.WriteStartElement("HoldLocation", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bHoldLocation.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If bDrawParametric <> oCompareADP.bDrawParametric Then
      xSerializationWriter.WriteStartElement("DrawParametric", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bDrawParametric.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If oFillStyle <> oCompareADP.oFillStyle Then
      xSerializationWriter.WriteStartElement("FillStyle", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, CInt(oFillStyle).ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If bCloseShape <> oCompareADP.bCloseShape Then
      xSerializationWriter.WriteStartElement("CloseShape", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bCloseShape.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If bAutoGenerateComponents <> oCompareADP.bAutoGenerateComponents Then
      xSerializationWriter.WriteStartElement("AutoGenerateComponents", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bAutoGenerateComponents.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    ' This compares references, not values. A settings object equal in content but distinct from
    ' the default's instance is still written.
    If oAssignedOffsetSettings IsNot oCompareADP.oAssignedOffsetSettings Then
      xSerializationWriter.WriteStartElement("AssignedOffsetSettings", Nothing)
      ' WriteRaw inserts the nested XML as it is, with no escaping. The nested serialization
      ' must therefore be a well-formed fragment by itself.
      xSerializationWriter.WriteRaw(oAssignedOffsetSettings.GetSerialization(ForStandard, ForHashCode))
      xSerializationWriter.WriteEndElement()
    End If

    If bInvalidOffsettedShape <> oCompareADP.bInvalidOffsettedShape Then
      xSerializationWriter.WriteStartElement("InvalidOffsettedShape", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bInvalidOffsettedShape.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If bAddReportingLayers <> oCompareADP.bAddReportingLayers Then
      xSerializationWriter.WriteStartElement("AddReportingLayers", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bAddReportingLayers.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If bSyncingEnabled <> oCompareADP.bSyncingEnabled Then
      xSerializationWriter.WriteStartElement("SyncingEnabled", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, bSyncingEnabled.ToString)
      xSerializationWriter.WriteEndElement()
    End If

    If RecalculationMethod <> oCompareADP.RecalculationMethod Then
      xSerializationWriter.WriteStartElement("RecalculationMethod", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, RecalculationMethod.ToString())
      xSerializationWriter.WriteEndElement()
    End If

    If oShapeLookupList <> oCompareADP.oShapeLookupList Then
      xSerializationWriter.WriteStartElement("ShapeLookupList", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, CInt(oShapeLookupList).ToString)
      xSerializationWriter.WriteEndElement()
    End If

    ' Drawing settings, sub-unit attributes and DrawChildrenParametrics are written every time,
    ' with no default comparison.
    xSerializationWriter.WriteStartElement("DrawingSettings", Nothing)
    xSerializationWriter.WriteRaw(oDrawingSettings.GetSerialization(ForStandard, ForHashCode))
    xSerializationWriter.WriteEndElement()

    xSerializationWriter.WriteStartElement("SubUnitCreationAttributes", Nothing)
    xSerializationWriter.WriteRaw(SubUnitCreationAttributes.GetSerialization(ForStandard, ForHashCode))
    xSerializationWriter.WriteEndElement()

    xSerializationWriter.WriteStartElement("DrawChildrenParametrics", Nothing)
    xSerializationWriter.WriteAttributeString(SerializationAttributeValue, DrawChildrenParametrics.ToString())
    xSerializationWriter.WriteEndElement()

    If iLastEqualSizingWidthCount <> oCompareADP.iLastEqualSizingWidthCount Then
      xSerializationWriter.WriteStartElement("LastEqualSizingWidthCount", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, iLastEqualSizingWidthCount.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    If iLastEqualSizingHeightCount <> oCompareADP.iLastEqualSizingHeightCount Then
      xSerializationWriter.WriteStartElement("LastEqualSizingHeightCount", Nothing)
      xSerializationWriter.WriteAttributeString(SerializationAttributeValue, iLastEqualSizingHeightCount.ToString(Globalization.CultureInfo.InvariantCulture))
      xSerializationWriter.WriteEndElement()
    End If

    'assumed these are done in the sequence as loaded...there isn't going to be any situation in which 
    'a specific "order" of loading is needed...

    If oComponents.Count > 0 Then
      ' Components are written in list order, and loading is expected to rebuild them in that
      ' order.
      xSerializationWriter.WriteStartElement("Components")
      For Each oComponent In oComponents
        xSerializationWriter.WriteRaw(oComponent.GetSerialization(ForStandard, ForHashCode))
      Next
      xSerializationWriter.WriteEndElement()
    End If

    If oAdorners.Count > 0 Then
      xSerializationWriter.WriteStartElement("Adorners")
      For Each oAdorner In oAdorners
        xSerializationWriter.WriteStartElement("Adorner")
        ' The dictionary key goes in an attribute so the adorner can be put back under the same
        ' key when loaded.
        xSerializationWriter.WriteAttributeString("Key", oAdorner.Key)

        xSerializationWriter.WriteRaw(oAdorner.Value.GetSerialization(ForStandard, ForHashCode))
        xSerializationWriter.WriteEndElement()
      Next
      xSerializationWriter.WriteEndElement()
    End If

    If DrawingDetails.Count > 0 Then
      xSerializationWriter.WriteStartElement("DrawingDetails")
      For Each oDetail In DrawingDetails
        xSerializationWriter.WriteStartElement("DrawingDetail")
        xSerializationWriter.WriteAttributeString("Key", oDetail.Key)

        xSerializationWriter.WriteRaw(oDetail.Value.GetSerialization(ForStandard, ForHashCode))
        xSerializationWriter.WriteEndElement()
      Next
      xSerializationWriter.WriteEndElement()
    End If

    If MeasurementsInfo.Count > 0 Then
      xSerializationWriter.WriteStartElement("MeasurementsInfos")
      For Each oMeaInfo In MeasurementsInfo
        xSerializationWriter.WriteStartElement("MeasurementsInfo")
        ' The measurement type key is stored as an integer, like the other enums.
        xSerializationWriter.WriteAttributeString("MeasurementType", CInt(oMeaInfo.Key).ToString)

        xSerializationWriter.WriteRaw(oMeaInfo.Value.GetSerialization(ForStandard, ForHashCode))
        xSerializationWriter.WriteEndElement()
      Next
      xSerializationWriter.WriteEndElement()
    End If

    xSerializationWriter.WriteStartElement("SyncSettings", Nothing)
    xSerializationWriter.WriteRaw(SyncSettings.GetSerialization(ForStandard, ForHashCode))
    xSerializationWriter.WriteEndElement()

    xSerializationWriter.WriteStartElement("TrackUnhandledAddedChildADPs", Nothing)
    xSerializationWriter.WriteRaw(TrackUnhandledAddedChildADPs.ToString())
    xSerializationWriter.WriteEndElement()

    xSerializationWriter.WriteStartElement("TrackUnhandledRemovedChildADPs", Nothing)
    xSerializationWriter.WriteRaw(TrackUnhandledRemovedChildADPs.ToString())
    xSerializationWriter.WriteEndElement()

    ' Subclass data is written before the ADP element closes, so it ends up inside the ADP
    ' element.
    AppendCustomSerialization(xSerializationWriter, ForStandard, ForHashCode)

    xSerializationWriter.WriteEndElement() ' End ADP

    ' The writer must be flushed and closed before the builder is read. Otherwise buffered
    ' output, including closing tags, can be missing from the returned string.
    xSerializationWriter.Flush()
    xSerializationWriter.Close()

    Return sbSerialization.ToString
  End Function

  ''' <summary>
  ''' Used by the ADP to append additional information to its serialization. Should be called before the serialization ends.
  ''' This is called at the end of GetSerialization after the base serialization was completed.
  ''' </summary>
  ''' <param name="Writer">The writer object to serialize to</param>
  Public Overridable Sub AppendCustomSerialization(Writer As Xml.XmlWriter, ForStandard As Boolean, ForHashCode As Boolean)

  End Sub

  ''' <summary>
  ''' Gets called during deserialization, after all standard ADP/base ADP data has been loaded. Called by the classes that
  ''' override this object to load their specific information that was appended to the ADP serialization.
  ''' </summary>
  ''' <param name="SourceNode">The source XML node containing the object's serialization</param>
  ''' <param name="FoundStandardValue">This is the value for the Standard attribute found in the serialization or the attribute with the same name passed through the serialization from a parent</param>
  ''' <returns>Returns the value of the Standard serialization element. Returns an empty string to pass the <paramref name="FoundStandardValue" /> value. Returns "False" for not standard or "True" for standard, indicating if the serialization contained standard data.</returns>
  ''' <remarks></remarks>
  Public Overridable Function LoadCustomSerialization(ByVal SourceNode As Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

    ' An empty string tells the caller to keep FoundStandardValue unchanged.
    Return ""
  End Function

  ''' <summary>
  ''' Retrieves a specified ADPs based on the serialization containing the ADP.
  ''' </summary>
  ''' <param name="ADPNode"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function GetADPFromSerialization(ByVal ADPNode As Xml.XmlNode, CheckPKUpdate As Boolean, ByVal ParamArray ConstructorOptions() As Object) As AAdvacnedDrawingParametric
    ' A node not named ADP, or a type that cannot be created, gives Nothing, not an exception.
    If ADPNode.Name = "ADP" Then
      Dim eADPType As AdvancedDrawingParametricTypes = AdvancedDrawingParametricTypes.NotSpecified
      Dim oADP As AAdvacnedDrawingParametric = Nothing

      ' A missing Type attribute leaves NotSpecified, which goes to the ClassName branch. A Type
      ' value that is not an integer makes Integer.Parse throw.
      If Not IsNothing(ADPNode.Attributes("Type")) Then
        eADPType = CType(Integer.Parse(ADPNode.Attributes("Type").Value), AdvancedDrawingParametricTypes)
      End If

      Select Case eADPType
        Case AdvancedDrawingParametricTypes.GeneralShape
          oADP = New GeneralShapeParametric
        Case AdvancedDrawingParametricTypes.SnRDoorSystem
          oADP = New StileAndRailDoorSystem
        Case AdvancedDrawingParametricTypes.SnRDoor
          oADP = New StileAndRailDoor
        Case AdvancedDrawingParametricTypes.SnRSlab
          oADP = New StileAndRailSlab
        Case AdvancedDrawingParametricTypes.SnRRail
          oADP = New StileAndRailRail
        Case AdvancedDrawingParametricTypes.SnRStile
          oADP = New StileAndRailStile
        Case AdvancedDrawingParametricTypes.SnRContinuousIntermediateRail
          oADP = New SnRContinuousIntermediateRailParametric
        Case AdvancedDrawingParametricTypes.SnRConfigurationPanel
          oADP = New SnRConfigurationPanelParametric
        Case AdvancedDrawingParametricTypes.SnRGlassPanel
          oADP = New SnRGlassPanelParametric
        Case AdvancedDrawingParametricTypes.SnRWoodPanel
          oADP = New SnRWoodPanelParametric
        Case AdvancedDrawingParametricTypes.SnRSpecialPanel
          oADP = New SnRSpecialPanelParametric
        Case AdvancedDrawingParametricTypes.SnRIntermediateRail
          oADP = New SnRIntermediateRailParametric
        Case AdvancedDrawingParametricTypes.SnRIntermediateStile
          oADP = New SnRIntermediateStileParametric

        Case Else
          ' Try to create a class based on the class name
          If ADPNode.Attributes("ClassName") IsNot Nothing Then

            ' Only classes in this assembly can be created by name. The match is case-sensitive
            ' because ignoreCase is False.
            Dim oAssem As System.Reflection.Assembly = GetType(AAdvacnedDrawingParametric).Assembly

            If oAssem IsNot Nothing Then

              ' Create an instance of the product
              oADP = CType(oAssem.CreateInstance(ADPNode.Attributes("ClassName").Value, False,
                                                 Reflection.BindingFlags.CreateInstance,
                                                 Nothing,
                                                 ConstructorOptions, Nothing, Nothing), AAdvacnedDrawingParametric)

            End If

          End If

      End Select

      If Not IsNothing(oADP) Then
        ' Values from the XML are applied after construction, so anything a constructor sets can
        ' be overwritten by stored values.
        oADP.LoadSerialization(ADPNode, CheckPKUpdate)
        Return oADP
      End If
    End If

    Return Nothing

  End Function

  Public Overridable Sub RegisterReferences(Settings As ADPRegisterReferencesSettings)

    ' At this level only the drawing details register references. Subclasses override this
    ' method to add their own.
    For Each oDetail In DrawingDetails.Values
      oDetail.RegisterReferences(Settings)
    Next

  End Sub
#End Region

#End Region

#Region "Superseded & Compatibility Methods"

  ''' <summary>
  ''' Copies ths source into this instance
  ''' </summary>
  ''' <param name="SourceObject">The object to copy from</param>
  ''' <remarks>This replaces the <see cref="CommonLibrary.ICopyFromExisting(Of T)">ICopyFromExisting</see> interface </remarks>
  Public Overridable Overloads Sub CopyFromExisting(SourceObject As AAdvacnedDrawingParametric)
    ' Get everything in the serialized state, which are serializable
    ' anyway so this works...
    '  base serialized data replaces the base serialized data
    SimpleCopyFromExisting(SourceObject)

    'To help on the background mode...
    ID = SourceObject.ID

    ' Copy everything that can't be serialized

    AutoCalculateShape = SourceObject.AutoCalculateShape

    ' These settings are reassigned after SimpleCopyFromExisting so they win over whatever the
    ' base copy set.
    HoldSize = SourceObject.HoldSize
    HoldLocation = SourceObject.HoldLocation
    DrawParametric = SourceObject.DrawParametric
    AutoGenerateComponenets = SourceObject.AutoGenerateComponenets
    CloseShape = SourceObject.CloseShape
    FillStyle = SourceObject.FillStyle

    AssignedOffsetSettings = SourceObject.AssignedOffsetSettings


    DimensionReportingSettings = SourceObject.DimensionReportingSettings

    ShapeLookupList = SourceObject.ShapeLookupList

    DrawChildrenParametrics = SourceObject.DrawChildrenParametrics

    GeneralOrientation = SourceObject.GeneralOrientation

    DrawOrder = SourceObject.DrawOrder

    ' The drawing settings are copied into this object's existing settings instance rather than
    ' replacing it.
    DrawingSettings.CopyFromExisting(SourceObject.DrawingSettings)

    ' Clear out all normaly adorners
    Adorners.Clear()

    ' Now
    For Each oAdorner In SourceObject.Adorners

      ' Each adorner is cloned with this object as its owner, so the copy's adorners are
      ' separate from the source's. Clearing first keeps Add from failing on a duplicate key.
      Adorners.Add(oAdorner.Key, DirectCast(oAdorner.Value.Clone(Me), AADPAdorner))

    Next

    ' Copy over the specs
    If Not IsNothing(SourceObject.CalculationSpecifications) Then
      ' When the source has no specifications, this object keeps its own unchanged.
      CalculationSpecifications.CopyFromExisting(SourceObject.CalculationSpecifications)
    End If

    ' An existing handler is kept. The source's handler is taken only when this object has none.
    If DefaultPropertyRequestedEvent Is Nothing Then DefaultPropertyRequestedEvent = SourceObject.DefaultPropertyRequestedEvent

    ' Copy all the other data from settings, specs and such
    SyncingEnabled = SourceObject.SyncingEnabled
    RecalculationMethod = SourceObject.RecalculationMethod
    OriginalShape = SourceObject.OriginalShape

    ' Each map is cleared before it is filled, because Add throws on a key that is already
    ' present.
    PropertyToDimension.Clear()
    For Each objectpair In SourceObject.PropertyToDimension
      PropertyToDimension.Add(objectpair.Key, objectpair.Value)
    Next


    PropertyToQuestion.Clear()
    For Each objectpair In SourceObject.PropertyToQuestion
      PropertyToQuestion.Add(objectpair.Key, objectpair.Value)
    Next

    PropertyToOther.Clear()
    For Each objectpair In SourceObject.PropertyToOther
      PropertyToOther.Add(objectpair.Key, objectpair.Value)
    Next
    ' The copy gets the same parent as the source.
    ParentADP = SourceObject.ParentADP

    LastEqualSizingWidthCount = SourceObject.LastEqualSizingWidthCount
    LastEqualSizingHeightCount = SourceObject.LastEqualSizingHeightCount

    SyncSettings.Copy(SourceObject.SyncSettings)

    TrackUnhandledAddedChildADPs = SourceObject.TrackUnhandledAddedChildADPs

    TrackUnhandledRemovedChildADPs = SourceObject.bTrackUnhandledRemovedChildADPs

    HistoryEnabled = SourceObject.HistoryEnabled

  End Sub

  Public Overloads Sub CopyFromExisting(SourceObject As ADPTempData)
    ' Apart from ShapeLookupList and SubUnitCreationAttributes, this overload assigns backing
    ' fields directly rather than going through the properties.
    ShapeLookupList = SourceObject.ShapeLookupList
    oFacing = SourceObject.oFacing
    oGeneralOrientation = SourceObject.oGeneralOrientation
    dStartX = SourceObject.dStartX
    dStartY = SourceObject.dStartY
    dHeadLength = SourceObject.dHeadLength
    dHorizontalDistance = SourceObject.dHorizontalDistance
    dVerticalFaceDimension = SourceObject.dVerticalFaceDimension
    dHorizontalFaceDimension = SourceObject.dHorizontalFaceDimension
    dInsideFaceDimension = SourceObject.dInsideFaceDimension
    dXAxis = SourceObject.dXAxis
    dYAxis = SourceObject.dYAxis
    dPitchAngle = SourceObject.dPitchAngle
    dSubMinorAxis = SourceObject.dSubMinorAxis
    dSubMajorAxis = SourceObject.dSubMajorAxis
    SubUnitCreationAttributes = SourceObject.SubUnitCreationAttributes
    oFillStyle = SourceObject.oFillStyle
    bAddReportingLayers = SourceObject.bAddReportingLayers
    bSyncingEnabled = SourceObject.bSyncingEnabled
    ' The offset settings are copied into this object's existing instance instead of taking the
    ' source's instance.
    oAssignedOffsetSettings.CopyFromExisting(SourceObject.oAssignedOffsetSettings)
    bInvalidOffsettedShape = SourceObject.bInvalidOffsettedShape
    bAutoCalculateShape = SourceObject.bAutoCalculateShape
    bHoldSize = SourceObject.bHoldSize
    bHoldLocation = SourceObject.bHoldLocation
    bDrawParametric = SourceObject.bDrawParametric
    ' The ID is taken from the temporary data, so this object takes on the source's identity.
    oID = SourceObject.oID
    oAssignedWindow = SourceObject.oAssignedWindow
    oAssignedWindowset = SourceObject.oAssignedWindowset
    bAutoGenerateComponents = SourceObject.bAutoGenerateComponents
    bCloseShape = SourceObject.bCloseShape
    oShape = SourceObject.oShape
    oOriginalShape = SourceObject.OriginalShape
  End Sub

#End Region

End Class
