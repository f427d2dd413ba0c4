/*
 * Entity classes that gather the group-code/value pairs of one drawing entity into typed DXFObject
 * fields. Each FillEntity takes one GroupCodeValuePair per call and offers it first to the
 * DXFCommonEntity base. Only if the base does not claim the pair is the code matched against the
 * entity's own fields; a match stores the value and returns true, and anything else returns false.
 * Most values stay as the raw string in DXFObject.Value, while hatch pattern-line numbers are
 * parsed to float. The polyline and hatch keep a current vertex or pattern line between calls, so
 * each instance must receive its pairs one at a time in file order.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    /// <summary>
    /// Holds one dimension entity. The point pairs X0/Y0, X3/Y3 and X4/Y4 and the text point X1/Y1
    /// are each stored as separate X and Y DXFObjects, so a caller must read both halves to rebuild
    /// a point; nothing here converts them to numbers.
    /// </summary>
    public class DXFDimensionLine : DXFCommonEntity
    {
        /// <summary>
        /// Backs the overridden Type property; the constructor sets Dimension, and the public
        /// setter can change it afterwards.
        /// </summary>
        private EEntityTypes m_eType;
        private DXFObject m_oX0;
        private DXFObject m_oY0;
        private DXFObject m_oX3;
        private DXFObject m_oY3;
        private DXFObject m_oX4;
        private DXFObject m_oY4;

        /// <summary>
        /// Fields for the text point; FillEntity fills them from the X1 and Y1 dimension codes, and
        /// they are exposed as TextPointX1 and TextPointY1.
        /// </summary>
        private DXFObject m_oTextPointX;
        private DXFObject m_oTextPointY;
        private DXFObject m_oDimensionType;
        private DXFObject m_oAngle;
        private DXFObject m_oAttachmentPoint;
        private DXFObject m_oUserDimensionText;
        private DXFObject m_oMeasuredDimensionText;


        /// <summary>
        /// Builds every field up front so FillEntity can assign .Value without null checks. Each
        /// DXFObject gets a numeric group code, a bool, two strings and a name taken from an
        /// EGraphicObjGroupCodes member. DimensionType and AttachmentPoint are the only ones
        /// created with true and non-empty strings; all the others get false and empty strings.
        /// </summary>
        public DXFDimensionLine()
        {
            m_eType = EEntityTypes.Dimension;
            // The text point's codes come from EDimensionGroupCodes X1/Y1, the same constants
            // FillEntity matches, while its names come from EGraphicObjGroupCodes.
            m_oTextPointX = new DXFObject((int)EDimensionGroupCodes.X1, false, "", "", EGraphicObjGroupCodes.X1.ToString());
            m_oTextPointY = new DXFObject((int)EDimensionGroupCodes.Y1, false, "", "", EGraphicObjGroupCodes.Y1.ToString());
            // The group code given to X0 and Y0 here comes from EGraphicObjGroupCodes, while
            // FillEntity selects these fields by EDimensionGroupCodes.X0 and Y0. The code stored
            // in the object and the code that fills it are therefore defined in two different
            // enums.
            m_oX0 = new DXFObject((int)EGraphicObjGroupCodes.X0, false, "", "", EGraphicObjGroupCodes.X0.ToString());
            m_oY0 = new DXFObject((int)EGraphicObjGroupCodes.Y0, false, "", "", EGraphicObjGroupCodes.Y0.ToString());

            m_oX3 = new DXFObject((int)EDimensionGroupCodes.X3, false, "", "", EGraphicObjGroupCodes.X3.ToString());
            m_oY3 = new DXFObject((int)EDimensionGroupCodes.Y3, false, "", "", EGraphicObjGroupCodes.Y3.ToString());
            m_oX4 = new DXFObject((int)EDimensionGroupCodes.X4, false, "", "", EGraphicObjGroupCodes.X4.ToString());
            m_oY4 = new DXFObject((int)EDimensionGroupCodes.Y4, false, "", "", EGraphicObjGroupCodes.Y4.ToString());

            m_oDimensionType = new DXFObject((int)EDimensionGroupCodes.DimensionType, true, "32", "32", EGraphicObjGroupCodes.DimensionType.ToString());
            // Angle is filled from EDimensionGroupCodes.Angle but named after
            // EGraphicObjGroupCodes.Rotation; the user and measured texts are likewise named Text
            // and Measurement.
            m_oAngle = new DXFObject((int)EDimensionGroupCodes.Angle, false, "", "", EGraphicObjGroupCodes.Rotation.ToString());
            m_oAttachmentPoint = new DXFObject((int)EDimensionGroupCodes.AttachmentPoint, true, "5", "5", EGraphicObjGroupCodes.AttachmentPoint.ToString());
            m_oUserDimensionText = new DXFObject((int)EDimensionGroupCodes.UserDimensionText, false, "", "", EGraphicObjGroupCodes.Text.ToString());
            m_oMeasuredDimensionText = new DXFObject((int)EDimensionGroupCodes.MeasuredDimensionText, false, "", "", EGraphicObjGroupCodes.Measurement.ToString());
        }

        /// <summary>
        /// Overrides the base entity's Type with a plain get/set over m_eType; nothing here checks
        /// that an assigned value matches this class.
        /// </summary>
        public override EEntityTypes Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        /// <summary>
        /// Every DXFObject property in this class exposes the field itself. Assigning a new object
        /// replaces the one FillEntity writes into, so later pairs land in the new object.
        /// Assigning null makes the next matching FillEntity call throw NullReferenceException.
        /// </summary>
        public DXFObject X0
        {
            get
            {
                return m_oX0;
            }
            set
            {
                m_oX0 = value;
            }
        }
        public DXFObject Y0
        {
            get
            {
                return m_oY0;
            }
            set
            {
                m_oY0 = value;
            }
        }
        public DXFObject X3
        {
            get
            {
                return m_oX3;
            }
            set
            {
                m_oX3 = value;
            }
        }
        public DXFObject Y3
        {
            get
            {
                return m_oY3;
            }
            set
            {
                m_oY3 = value;
            }
        }
        public DXFObject X4
        {
            get
            {
                return m_oX4;
            }
            set
            {
                m_oX4 = value;
            }
        }
        public DXFObject Y4
        {
            get
            {
                return m_oY4;
            }
            set
            {
                m_oY4 = value;
            }
        }

        public DXFObject TextPointX1
        {
            get
            {
                return m_oTextPointX;
            }
            set
            {
                m_oTextPointX = value;
            }
        }
        public DXFObject TextPointY1
        {
            get
            {
                return m_oTextPointY;
            }
            set
            {
                m_oTextPointY = value;
            }
        }
        public DXFObject DimensionType
        {
            get
            {
                return m_oDimensionType;
            }
            set
            {
                m_oDimensionType = value;
            }
        }
        public DXFObject Angle
        {
            get
            {
                return m_oAngle;
            }
            set
            {
                m_oAngle = value;
            }
        }
        public DXFObject AttachmentPoint
        {
            get
            {
                return m_oAttachmentPoint;
            }
            set
            {
                m_oAttachmentPoint = value;
            }
        }
        public DXFObject UserDimensionText
        {
            get
            {
                return m_oUserDimensionText;
            }
            set
            {
                m_oUserDimensionText = value;
            }
        }
        public DXFObject MeasuredDimensionText
        {
            get
            {
                return m_oMeasuredDimensionText;
            }
            set
            {
                m_oMeasuredDimensionText = value;
            }
        }
        /// <summary>
        /// Consumes one pair. The base class gets the first chance, and only a pair it rejects is
        /// matched here by its raw integer code against EDimensionGroupCodes. A match overwrites
        /// that field's Value with the pair's string, so when a code appears twice the last one
        /// wins: for example, two Angle pairs leave only the second value. The result tells the
        /// caller whether this entity or its base used the pair.
        /// </summary>
        public override bool FillEntity(GroupCodeValuePair pair)
        {
            // Calling the base first means a code the base claims never reaches the switch below,
            // even if it equals one of the dimension codes.
            bool bRet = base.FillEntity(pair);
            if (!bRet)
            {
                // Each case sets bRet before storing, so the method returns true for every listed
                // code even when the value string is empty.
                switch (pair.GroupCode)
                {
                    case (int)EDimensionGroupCodes.X0:
                        bRet = true;
                        m_oX0.Value = pair.Value;
                        break;
                    case (int)EDimensionGroupCodes.Y0:
                        bRet = true;
                        m_oY0.Value = pair.Value;
                        break;

                    case (int)EDimensionGroupCodes.X1:
                        bRet = true;
                        m_oTextPointX.Value = pair.Value;
                        break;
                    case (int)EDimensionGroupCodes.Y1:
                        bRet = true;
                        m_oTextPointY.Value = pair.Value;
                        break;

                    case (int)EDimensionGroupCodes.X3:
                        bRet = true;
                        m_oX3.Value = pair.Value;
                        break;
                    case (int)EDimensionGroupCodes.Y3:
                        bRet = true;
                        m_oY3.Value = pair.Value;
                        break;

                    case (int)EDimensionGroupCodes.X4:
                        bRet = true;
                        m_oX4.Value = pair.Value;
                        break;
                    case (int)EDimensionGroupCodes.Y4:
                        bRet = true;
                        m_oY4.Value = pair.Value;
                        break;

                    case (int)EDimensionGroupCodes.DimensionType:
                        bRet = true;
                        m_oDimensionType.Value = pair.Value;
                        break;

                    case (int)EDimensionGroupCodes.AttachmentPoint:
                        bRet = true;
                        m_oAttachmentPoint.Value = pair.Value;
                        break;

                    case (int)EDimensionGroupCodes.Angle:
                        bRet = true;
                        m_oAngle.Value = pair.Value;
                        break;

                    case (int)EDimensionGroupCodes.MeasuredDimensionText:
                        bRet = true;
                        m_oMeasuredDimensionText.Value = pair.Value;
                        break;
                    case (int)EDimensionGroupCodes.UserDimensionText:
                        bRet = true;
                        m_oUserDimensionText.Value = pair.Value;
                        break;

                    // Any other code leaves all fields untouched, and the method returns the
                    // base's false.
                    default:
                        break;
                }
            }
            return bRet;
        }

    }

    /// <summary>
    /// Holds one line entity: a start point from the X0/Y0/Z0 codes, an end point from the X1/Y1/Z1
    /// codes, and the thickness, line type and line weight, each as a DXFObject whose Value holds
    /// the pair's text.
    /// </summary>
    public class DXFLine : DXFCommonEntity
    {
        private EEntityTypes m_eType;
        private DXFObject m_oThickness;
        private DXFObject m_oLineType;
        private DXFObject m_oLineWeight;
        private DXFObject m_oStartX;
        private DXFObject m_oStartY;
        private DXFObject m_oStartZ;
        private DXFObject m_oEndX;
        private DXFObject m_oEndY;
        private DXFObject m_oEndZ;

        /// <summary>
        /// Thickness, line type and line weight are created with true and a "0" string, and the six
        /// coordinates with false and empty strings; a coordinate that no pair supplies stays as
        /// constructed.
        /// </summary>
        public DXFLine()
        {
            m_eType = EEntityTypes.Line;
            // These three take their group codes from ELineGroupCodes, but FillEntity matches them
            // through EGraphicObjGroupCodes.Thickness, LineType and LineWeight.
            m_oThickness = new DXFObject((int)ELineGroupCodes.Thickness, true, "0", "", EGraphicObjGroupCodes.Thickness.ToString());
            m_oLineType = new DXFObject((int)ELineGroupCodes.LineType, true, "0", "", EGraphicObjGroupCodes.LineType.ToString());
            m_oLineWeight = new DXFObject((int)ELineGroupCodes.LineWeight, true, "0", "", EGraphicObjGroupCodes.LineWeight.ToString());

            m_oStartX = new DXFObject((int)EGraphicObjGroupCodes.X0, false, "", "", EGraphicObjGroupCodes.X0.ToString());
            m_oStartY = new DXFObject((int)EGraphicObjGroupCodes.Y0, false, "", "", EGraphicObjGroupCodes.Y0.ToString());
            m_oStartZ = new DXFObject((int)EGraphicObjGroupCodes.Z0, false, "", "", EGraphicObjGroupCodes.Z0.ToString());
            // The end-point codes are the X1/Y1/Z1 graphic-object codes that FillEntity routes to
            // EndX, EndY and EndZ.
            m_oEndX = new DXFObject((int)EGraphicObjGroupCodes.X1, false, "", "", EGraphicObjGroupCodes.X1.ToString());
            m_oEndY = new DXFObject((int)EGraphicObjGroupCodes.Y1, false, "", "", EGraphicObjGroupCodes.Y1.ToString());
            m_oEndZ = new DXFObject((int)EGraphicObjGroupCodes.Z1, false, "", "", EGraphicObjGroupCodes.Z1.ToString());
        }
        public override EEntityTypes Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        /// <summary>
        /// As in DXFDimensionLine, these properties expose the fields directly; a replacement
        /// object receives all later FillEntity writes for its code.
        /// </summary>
        public DXFObject Thickness
        {
            get
            {
                return m_oThickness;
            }
            set
            {
                m_oThickness = value;
            }
        }
        public DXFObject LineType
        {
            get
            {
                return m_oLineType;
            }
            set
            {
                m_oLineType = value;
            }
        }
        public DXFObject LineWeight
        {
            get
            {
                return m_oLineWeight;
            }
            set
            {
                m_oLineWeight = value;
            }
        }
        public DXFObject StartX
        {
            get
            {
                return m_oStartX;
            }
            set
            {
                m_oStartX = value;
            }
        }
        public DXFObject StartY
        {
            get
            {
                return m_oStartY;
            }
            set
            {
                m_oStartY = value;
            }
        }
        public DXFObject StartZ
        {
            get
            {
                return m_oStartZ;
            }
            set
            {
                m_oStartZ = value;
            }
        }
        public DXFObject EndX
        {
            get
            {
                return m_oEndX;
            }
            set
            {
                m_oEndX = value;
            }
        }
        public DXFObject EndY
        {
            get
            {
                return m_oEndY;
            }
            set
            {
                m_oEndY = value;
            }
        }
        public DXFObject EndZ
        {
            get
            {
                return m_oEndZ;
            }
            set
            {
                m_oEndZ = value;
            }
        }

        /// <summary>
        /// Uses the same flow as the other entities: base first, then a match on this entity's
        /// codes, returning true only for a pair that was stored.
        /// </summary>
        public override bool FillEntity(GroupCodeValuePair pair)
        {
            bool bRet = base.FillEntity(pair);

            if (!bRet)
            {
                // Casting the int code to EGraphicObjGroupCodes never throws, even for a value the
                // enum does not define; such a value simply reaches default. For example, a pair
                // whose code equals EGraphicObjGroupCodes.X1 goes to EndX, not StartX.
                switch ((EGraphicObjGroupCodes)pair.GroupCode)
                {
                    case EGraphicObjGroupCodes.X0:
                        bRet = true;
                        m_oStartX.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Y0:
                        bRet = true;
                        m_oStartY.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Z0:
                        bRet = true;
                        m_oStartZ.Value = pair.Value;
                        break;

                    case EGraphicObjGroupCodes.X1:
                        bRet = true;
                        m_oEndX.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Y1:
                        bRet = true;
                        m_oEndY.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Z1:
                        bRet = true;
                        m_oEndZ.Value = pair.Value;
                        break;

                    case EGraphicObjGroupCodes.Thickness:
                        bRet = true;
                        m_oThickness.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.LineType:
                        bRet = true;
                        m_oLineType.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.LineWeight:
                        bRet = true;
                        m_oLineWeight.Value = pair.Value;
                        break;

                    default:
                        break;
                }
            }
            return bRet;
        }

    }

    /// <summary>
    /// Holds one circle: centre coordinates from the X0/Y0/Z0 codes, a radius, and thickness, line
    /// type and line weight.
    /// </summary>
    public class DXFCircle : DXFCommonEntity
    {
        private EEntityTypes m_eType;
        private DXFObject m_oThickness;
        private DXFObject m_oLineType;
        private DXFObject m_oLineWeight;
        private DXFObject m_oCenterX;
        private DXFObject m_oCenterY;
        private DXFObject m_oCenterZ;
        private DXFObject m_oRadius;

        /// <summary>
        /// Unlike DXFLine, the centre and radius here are created with true and empty strings, the
        /// same flag that the style fields use.
        /// </summary>
        public DXFCircle()
        {
            m_eType = EEntityTypes.Circle;
            m_oThickness = new DXFObject((int)EGraphicObjGroupCodes.Thickness, true, "0", "", EGraphicObjGroupCodes.Thickness.ToString());
            m_oLineType = new DXFObject((int)EGraphicObjGroupCodes.LineType, true, "0", "", EGraphicObjGroupCodes.LineType.ToString());
            m_oLineWeight = new DXFObject((int)EGraphicObjGroupCodes.LineWeight, true, "0", "", EGraphicObjGroupCodes.LineWeight.ToString());

            m_oCenterX = new DXFObject((int)EGraphicObjGroupCodes.X0, true, "", "", EGraphicObjGroupCodes.X0.ToString());
            m_oCenterY = new DXFObject((int)EGraphicObjGroupCodes.Y0, true, "", "", EGraphicObjGroupCodes.Y0.ToString());
            m_oCenterZ = new DXFObject((int)EGraphicObjGroupCodes.Z0, true, "", "", EGraphicObjGroupCodes.Z0.ToString());
            // The radius object takes its code and name from EArcGroupCodes, while FillEntity
            // matches EGraphicObjGroupCodes.Radius.
            m_oRadius = new DXFObject((int)EArcGroupCodes.Radius, true, "", "", EArcGroupCodes.Radius.ToString());
        }
        public override EEntityTypes Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        public DXFObject Thickness
        {
            get
            {
                return m_oThickness;
            }
            set
            {
                m_oThickness = value;
            }
        }
        public DXFObject LineType
        {
            get
            {
                return m_oLineType;
            }
            set
            {
                m_oLineType = value;
            }
        }
        public DXFObject LineWeight
        {
            get
            {
                return m_oLineWeight;
            }
            set
            {
                m_oLineWeight = value;
            }
        }
        public DXFObject CenterX
        {
            get
            {
                return m_oCenterX;
            }
            set
            {
                m_oCenterX = value;
            }
        }
        public DXFObject CenterY
        {
            get
            {
                return m_oCenterY;
            }
            set
            {
                m_oCenterY = value;
            }
        }
        public DXFObject CenterZ
        {
            get
            {
                return m_oCenterZ;
            }
            set
            {
                m_oCenterZ = value;
            }
        }
        public DXFObject Radius
        {
            get
            {
                return m_oRadius;
            }
            set
            {
                m_oRadius = value;
            }
        }
        public override bool FillEntity(GroupCodeValuePair pair)
        {
            bool bRet = base.FillEntity(pair);

            if (!bRet)
            {
                // The code is cast to EGraphicObjGroupCodes as in DXFLine, so undefined codes fall
                // to default and the method returns false.
                switch ((EGraphicObjGroupCodes)pair.GroupCode)
                {
                    case EGraphicObjGroupCodes.X0:
                        bRet = true;
                        m_oCenterX.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Y0:
                        bRet = true;
                        m_oCenterY.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Z0:
                        bRet = true;
                        m_oCenterZ.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Radius:
                        bRet = true;
                        m_oRadius.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Thickness:
                        bRet = true;
                        m_oThickness.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.LineType:
                        bRet = true;
                        m_oLineType.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.LineWeight:
                        bRet = true;
                        m_oLineWeight.Value = pair.Value;
                        break;

                    default:
                        break;
                }
            }
            return bRet;
        }

    }

    /// <summary>
    /// Holds one arc: the circle fields (centre, radius, thickness, line type, line weight) plus
    /// start and end angles, all as string-valued DXFObjects.
    /// </summary>
    public class DXFArc : DXFCommonEntity
    {
        private EEntityTypes m_eType;
        private DXFObject m_oThickness;
        private DXFObject m_oLineType;
        private DXFObject m_oLineWeight;
        private DXFObject m_oCenterX;
        private DXFObject m_oCenterY;
        private DXFObject m_oCenterZ;
        private DXFObject m_oRadius;
        private DXFObject m_oStartAngle;
        private DXFObject m_oEndAngle;

        /// <summary>
        /// All nine fields are created here with true; the style fields get a "0" string and the
        /// geometry fields empty strings.
        /// </summary>
        public DXFArc()
        {
            m_eType = EEntityTypes.Arc;
            m_oThickness = new DXFObject((int)EGraphicObjGroupCodes.Thickness, true, "0", "", EGraphicObjGroupCodes.Thickness.ToString());
            m_oLineType = new DXFObject((int)EGraphicObjGroupCodes.LineType, true, "0", "", EGraphicObjGroupCodes.LineType.ToString());
            m_oLineWeight = new DXFObject((int)EGraphicObjGroupCodes.LineWeight, true, "0", "", EGraphicObjGroupCodes.LineWeight.ToString());

            m_oCenterX = new DXFObject((int)EGraphicObjGroupCodes.X0, true, "", "", EGraphicObjGroupCodes.X0.ToString());
            m_oCenterY = new DXFObject((int)EGraphicObjGroupCodes.Y0, true, "", "", EGraphicObjGroupCodes.Y0.ToString());
            m_oCenterZ = new DXFObject((int)EGraphicObjGroupCodes.Z0, true, "", "", EGraphicObjGroupCodes.Z0.ToString());
            m_oRadius = new DXFObject((int)EArcGroupCodes.Radius, true, "", "", EArcGroupCodes.Radius.ToString());
            m_oStartAngle = new DXFObject((int)EArcGroupCodes.StartAngle, true, "", "", EArcGroupCodes.StartAngle.ToString());
            m_oEndAngle = new DXFObject((int)EArcGroupCodes.EndAngle, true, "", "", EArcGroupCodes.EndAngle.ToString());
        }
        public override EEntityTypes Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        public DXFObject Thickness
        {
            get
            {
                return m_oThickness;
            }
            set
            {
                m_oThickness = value;
            }
        }
        public DXFObject LineType
        {
            get
            {
                return m_oLineType;
            }
            set
            {
                m_oLineType = value;
            }
        }
        public DXFObject LineWeight
        {
            get
            {
                return m_oLineWeight;
            }
            set
            {
                m_oLineWeight = value;
            }
        }
        public DXFObject CenterX
        {
            get
            {
                return m_oCenterX;
            }
            set
            {
                m_oCenterX = value;
            }
        }
        public DXFObject CenterY
        {
            get
            {
                return m_oCenterY;
            }
            set
            {
                m_oCenterY = value;
            }
        }
        public DXFObject CenterZ
        {
            get
            {
                return m_oCenterZ;
            }
            set
            {
                m_oCenterZ = value;
            }
        }
        public DXFObject StartAngle
        {
            get
            {
                return m_oStartAngle;
            }
            set
            {
                m_oStartAngle = value;
            }
        }
        public DXFObject EndAngle
        {
            get
            {
                return m_oEndAngle;
            }
            set
            {
                m_oEndAngle = value;
            }
        }
        public DXFObject Radius
        {
            get
            {
                return m_oRadius;
            }
            set
            {
                m_oRadius = value;
            }
        }

        public override bool FillEntity(GroupCodeValuePair pair)
        {
            bool bRet = base.FillEntity(pair);

            if (!bRet)
            {
                // Codes are matched through EGraphicObjGroupCodes. A repeated code overwrites the
                // earlier value, and unknown codes return false.
                switch ((EGraphicObjGroupCodes)pair.GroupCode)
                {
                    case EGraphicObjGroupCodes.X0:
                        bRet = true;
                        m_oCenterX.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Y0:
                        bRet = true;
                        m_oCenterY.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Z0:
                        bRet = true;
                        m_oCenterZ.Value = pair.Value;
                        break;
                    // Start and end angles are matched through EGraphicObjGroupCodes (the start angle is its
                    // Rotation, code 50). Their constructors use EArcGroupCodes, so those values must agree.
                    case EGraphicObjGroupCodes.Rotation:
                        bRet = true;
                        m_oStartAngle.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.EndAngle:
                        bRet = true;
                        m_oEndAngle.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Radius:
                        bRet = true;
                        m_oRadius.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.Thickness:
                        bRet = true;
                        m_oThickness.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.LineType:
                        bRet = true;
                        m_oLineType.Value = pair.Value;
                        break;
                    case EGraphicObjGroupCodes.LineWeight:
                        bRet = true;
                        m_oLineWeight.Value = pair.Value;
                        break;

                    default:
                        break;
                }
            }
            return bRet;
        }

    }

    /// <summary>
    /// Holds one lightweight polyline: entity-wide settings (thickness, elevation, constant width,
    /// flag, vertex count, AcDbPolyline) and an ordered list of DXFVertex objects built while pairs
    /// are read.
    /// </summary>
    public class DXFLWPolyline : DXFCommonEntity
    {
        private EEntityTypes m_eType;
        private DXFObject m_oThickness;
        private DXFObject m_oElevation;
        private DXFObject m_oConstantWidth;
        private DXFObject m_oPolylineFlag;

        private DXFObject m_oNumberOfVertices;
        private DXFObject m_oAcDbPolyline;

        /// <summary>
        /// An untyped ArrayList; every item FillEntity adds is a DXFVertex, in the order its X pair
        /// arrived.
        /// </summary>
        private System.Collections.ArrayList m_alVertices;
        /// <summary>
        /// Counts the X pairs seen, one per vertex started; the constructor sets it to zero and
        /// FillEntity only increments it.
        /// </summary>
        private int m_nCounter;
        /// <summary>
        /// The vertex that Y, bulge and width pairs are written into; it is null until the first X
        /// pair, then always the most recently added vertex.
        /// </summary>
        private DXFVertex m_oCurrentVertex;

        /// <summary>
        /// The scalar settings are created with true and a "0" string, and NumberOfVertices and
        /// AcDbPolyline with false and empty strings. The vertex list starts empty.
        /// </summary>
        public DXFLWPolyline()
        {
            m_eType = EEntityTypes.LWPolyLine;
            m_oThickness = new DXFObject((int)ELWPolylineGroupCodes.Thickness, true, "0", "", EGraphicObjGroupCodes.Thickness.ToString());
            m_oElevation = new DXFObject((int)ELWPolylineGroupCodes.Elevation, true, "0", "", EGraphicObjGroupCodes.Elevation.ToString());
            m_oConstantWidth = new DXFObject((int)ELWPolylineGroupCodes.ConstantWidth, true, "0", "", ELWPolylineGroupCodes.ConstantWidth.ToString());
            m_oPolylineFlag = new DXFObject((int)ELWPolylineGroupCodes.PolylineFlag, true, "0", "", ELWPolylineGroupCodes.PolylineFlag.ToString());

            m_oNumberOfVertices = new DXFObject((int)ELWPolylineGroupCodes.NumberOfVertices, false, "", "", ELWPolylineGroupCodes.NumberOfVertices.ToString());
            m_oAcDbPolyline = new DXFObject((int)ELWPolylineGroupCodes.AcDbPolyline, false, "", "", ELWPolylineGroupCodes.AcDbPolyline.ToString());

            m_alVertices = new System.Collections.ArrayList();
            m_nCounter = 0;
            m_oCurrentVertex = null;
        }

        public override EEntityTypes Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        public DXFObject Thickness
        {
            get
            {
                return m_oThickness;
            }
            set
            {
                m_oThickness = value;
            }
        }
        public DXFObject Elevation
        {
            get
            {
                return m_oElevation;
            }
            set
            {
                m_oElevation = value;
            }
        }
        public DXFObject ConstantWidth
        {
            get
            {
                return m_oConstantWidth;
            }
            set
            {
                m_oConstantWidth = value;
            }
        }
        public DXFObject PolylineFlag
        {
            get
            {
                return m_oPolylineFlag;
            }
            set
            {
                m_oPolylineFlag = value;
            }
        }

        /// <summary>
        /// NumberOfVertices stores the count pair as text; FillEntity does not compare it with
        /// Vertices.Count.
        /// </summary>
        public DXFObject NumberOfVertices
        {
            get
            {
                return m_oNumberOfVertices;
            }
            set
            {
                m_oNumberOfVertices = value;
            }
        }
        public DXFObject AcDbPolyline
        {
            get
            {
                return m_oAcDbPolyline;
            }
            set
            {
                m_oAcDbPolyline = value;
            }
        }
        /// <summary>
        /// Replacing the list does not reset m_oCurrentVertex. Until the next X pair, Y, bulge and
        /// width values still go to the vertex last added to the old list.
        /// </summary>
        public System.Collections.ArrayList Vertices
        {
            get
            {
                return m_alVertices;
            }
            set
            {
                m_alVertices = value;
            }
        }

        /// <summary>
        /// Handles one pair in two steps: entity-wide codes are matched first, then vertex codes.
        /// The vertex step runs whenever the base did not claim the pair, whatever the first switch
        /// did.
        /// </summary>
        public override bool FillEntity(GroupCodeValuePair pair)
        {
            bool bRet = base.FillEntity(pair);
            if (!bRet)
            {
                // Entity-wide codes are matched by their ELWPolylineGroupCodes values; a repeat
                // overwrites the earlier value.
                switch (pair.GroupCode)
                {
                    case (int)ELWPolylineGroupCodes.Thickness:
                        bRet = true;
                        m_oThickness.Value = pair.Value;
                        break;
                    case (int)ELWPolylineGroupCodes.Elevation:
                        bRet = true;
                        m_oElevation.Value = pair.Value;
                        break;
                    case (int)ELWPolylineGroupCodes.ConstantWidth:
                        bRet = true;
                        m_oConstantWidth.Value = pair.Value;
                        break;
                    case (int)ELWPolylineGroupCodes.PolylineFlag:
                        bRet = true;
                        m_oPolylineFlag.Value = pair.Value;
                        break;
                    case (int)ELWPolylineGroupCodes.NumberOfVertices:
                        bRet = true;
                        m_oNumberOfVertices.Value = pair.Value;
                        break;
                    case (int)ELWPolylineGroupCodes.AcDbPolyline:
                        bRet = true;
                        m_oAcDbPolyline.Value = pair.Value;
                        break;
                    default:
                        break;
                }
                // Vertex codes are tested as a group before the inner switch picks the field.
                if (pair.GroupCode == (int)ELWPolylineGroupCodes.X ||
                pair.GroupCode == (int)ELWPolylineGroupCodes.Y ||
                pair.GroupCode == (int)ELWPolylineGroupCodes.Bulge ||
                pair.GroupCode == (int)ELWPolylineGroupCodes.StartWidth ||
                pair.GroupCode == (int)ELWPolylineGroupCodes.EndWidth)
                {
                    switch (pair.GroupCode)
                    {
                        // An X pair always opens a new vertex and appends it, so each vertex
                        // begins with X. For example, the pairs X, Y, X, Y, Bulge give two
                        // vertices, and the bulge belongs to the second.
                        case (int)ELWPolylineGroupCodes.X:
                            m_nCounter++;

                            m_oCurrentVertex = new DXFVertex();
                            m_alVertices.Add(m_oCurrentVertex);
                            bRet = true;
                            m_oCurrentVertex.X.Value = pair.Value;
                            break;
                        // Y, bulge and widths go to the current vertex, so they must follow an X
                        // pair. Before the first X, m_oCurrentVertex is null and the assignment
                        // throws NullReferenceException.
                        case (int)ELWPolylineGroupCodes.Y:
                            bRet = true;
                            m_oCurrentVertex.Y.Value = pair.Value;
                            break;
                        case (int)ELWPolylineGroupCodes.Bulge:
                            bRet = true;
                            m_oCurrentVertex.Bulge.Value = pair.Value;
                            break;
                        case (int)ELWPolylineGroupCodes.StartWidth:
                            bRet = true;
                            m_oCurrentVertex.StartWidth.Value = pair.Value;
                            break;
                        case (int)ELWPolylineGroupCodes.EndWidth:
                            bRet = true;
                            m_oCurrentVertex.EndWidth.Value = pair.Value;
                            break;
                        default:
                            break;
                    }
                }
            }
            return bRet;
        }

    }

    /// <summary>
    /// One polyline or hatch vertex: X, Y, bulge and start/end width, each as a DXFObject. It has
    /// no FillEntity; DXFLWPolyline and DXFHatch write its Values directly.
    /// </summary>
    public class DXFVertex
    {
        private DXFObject m_oX;
        private DXFObject m_oY;
        private DXFObject m_oBulge;
        private DXFObject m_oStartWidth;
        private DXFObject m_oEndWidth;

        /// <summary>
        /// All five fields are created with false and empty strings, so a field that no pair sets
        /// stays as constructed. X and Y carry the X0/Y0 graphic-object codes, and the other three
        /// carry ELWPolylineGroupCodes codes.
        /// </summary>
        public DXFVertex()
        {
            m_oX = new DXFObject((int)EGraphicObjGroupCodes.X0, false, "", "", EGraphicObjGroupCodes.X0.ToString());
            m_oY = new DXFObject((int)EGraphicObjGroupCodes.Y0, false, "", "", EGraphicObjGroupCodes.Y0.ToString());
            m_oBulge = new DXFObject((int)ELWPolylineGroupCodes.Bulge, false, "", "", ELWPolylineGroupCodes.Bulge.ToString());
            m_oStartWidth = new DXFObject((int)ELWPolylineGroupCodes.StartWidth, false, "", "", ELWPolylineGroupCodes.StartWidth.ToString());
            m_oEndWidth = new DXFObject((int)ELWPolylineGroupCodes.EndWidth, false, "", "", ELWPolylineGroupCodes.EndWidth.ToString());
        }

        public DXFObject X
        {
            get
            {
                return m_oX;
            }
            set
            {
                m_oX = value;
            }
        }
        public DXFObject Y
        {
            get
            {
                return m_oY;
            }
            set
            {
                m_oY = value;
            }
        }
        public DXFObject Bulge
        {
            get
            {
                return m_oBulge;
            }
            set
            {
                m_oBulge = value;
            }
        }
        public DXFObject StartWidth
        {
            get
            {
                return m_oStartWidth;
            }
            set
            {
                m_oStartWidth = value;
            }
        }
        public DXFObject EndWidth
        {
            get
            {
                return m_oEndWidth;
            }
            set
            {
                m_oEndWidth = value;
            }
        }
    }

    /// <summary>
    /// Holds one text entity: insertion X/Y, rotation angle, height and the text string. The same
    /// class serves multi-line text when Type is set to MText; in that case, inline codes of one
    /// fixed shape are removed from the string.
    /// </summary>
    public class DXFText : DXFCommonEntity
    {
        private EEntityTypes m_eType;
        private DXFObject m_oX;
        private DXFObject m_oY;
        private DXFObject m_oAngle;
        private DXFObject m_oHeight;
        private DXFObject m_oText;

        /// <summary>
        /// Type starts as Text. The MText branch in FillEntity therefore applies only after a
        /// caller assigns EEntityTypes.MText, and only to text pairs received after that.
        /// </summary>
        public DXFText()
        {
            m_eType = EEntityTypes.Text;
            m_oX = new DXFObject((int)EGraphicObjGroupCodes.X0, true, "", "", EGraphicObjGroupCodes.X0.ToString());
            m_oY = new DXFObject((int)EGraphicObjGroupCodes.Y0, true, "", "", EGraphicObjGroupCodes.Y0.ToString());
            // Angle is filled from the Rotation code. Angle and Height start with a "0" string,
            // and position and text with empty strings.
            m_oAngle = new DXFObject((int)EGraphicObjGroupCodes.Rotation, true, "0", "", EGraphicObjGroupCodes.Rotation.ToString());
            m_oHeight = new DXFObject((int)EGraphicObjGroupCodes.Height, true, "0", "", EGraphicObjGroupCodes.Height.ToString());
            m_oText = new DXFObject((int)EGraphicObjGroupCodes.Text, true, "", "", EGraphicObjGroupCodes.Text.ToString());

        }
        public override EEntityTypes Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        public DXFObject X
        {
            get
            {
                return m_oX;
            }
            set
            {
                m_oX = value;
            }
        }
        public DXFObject Y
        {
            get
            {
                return m_oY;
            }
            set
            {
                m_oY = value;
            }
        }
        public DXFObject Angle
        {
            get
            {
                return m_oAngle;
            }
            set
            {
                m_oAngle = value;
            }
        }
        public DXFObject Height
        {
            get
            {
                return m_oHeight;
            }
            set
            {
                m_oHeight = value;
            }
        }
        public DXFObject Text
        {
            get
            {
                return m_oText;
            }
            set
            {
                m_oText = value;
            }
        }
        /// <summary>
        /// Base first, then text codes matched as ints against EGraphicObjGroupCodes. Repeated
        /// codes overwrite, so a second Text pair replaces the first rather than appending to it.
        /// </summary>
        public override bool FillEntity(GroupCodeValuePair pair)
        {
            bool bRet = base.FillEntity(pair);
            if (!bRet)
            {
                switch (pair.GroupCode)
                {
                    case (int)EGraphicObjGroupCodes.X0:
                        bRet = true;
                        m_oX.Value = pair.Value;
                        break;
                    case (int)EGraphicObjGroupCodes.Y0:
                        bRet = true;
                        m_oY.Value = pair.Value;
                        break;
                    case (int)EGraphicObjGroupCodes.Rotation:
                        bRet = true;
                        m_oAngle.Value = pair.Value;
                        break;
                    case (int)EGraphicObjGroupCodes.Height:
                        bRet = true;
                        m_oHeight.Value = pair.Value;
                        break;
                    case (int)EGraphicObjGroupCodes.Text:
                        bRet = true;
                        // The check reads the Type property at the moment the pair arrives.
                        if (Type == EEntityTypes.MText)
                        {
                            // Matches a backslash, one uppercase letter A–Z, one digit and a
                            // semicolon, and Replace removes every such run. For example,
                            // "\A1;Room 12" becomes "Room 12". Runs with more than one digit or a
                            // decimal, such as "\H2.5;", or with a lowercase letter, are left in
                            // place.
                            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex(@"[\\][A-Z][0-9][;]");
                            m_oText.Value = r.Replace(pair.Value, string.Empty);
                        }
                        else
                        {
                            // Plain text entities keep the value exactly as read, backslashes
                            // included.
                            m_oText.Value = pair.Value;
                        }
                        break;

                    default:
                        break;
                }
            }
            return bRet;
        }
    }

    /// <summary>
    /// Holds one hatch: a solid-fill flag, pixel size and scale as DXFObjects, a flat list of
    /// boundary vertices, and pattern lines with float fields. Vertices and pattern lines are
    /// collected across calls through the two current-item fields below.
    /// </summary>
    internal class DXFHatch : DXFCommonEntity
    {
        /// <summary>
        /// Non-null only while boundary points are accepted: group code 93 sets it to a fresh
        /// vertex that is not in Vertices, and the PixelSize code sets it back to null.
        /// </summary>
        private DXFVertex m_oCurrentVertex;
        /// <summary>
        /// Target of codes 43, 44, 45, 46 and 49. Code 53 sets it to the pattern line just added,
        /// and it is never cleared.
        /// </summary>
        private DXFPatternLine m_oCurrentPatternLine;

        /// <summary>
        /// Creates the three DXFObjects with true and a "0" string, plus empty lists, so FillEntity
        /// can add to them at once. Type is assigned through the overriding auto-property.
        /// </summary>
        public DXFHatch()
        {
            Type = EEntityTypes.Hatch;
            SolidFillFlag = new DXFObject((int)HatchGroupCodes.SolidFillFlag, true, "0", "", HatchGroupCodes.SolidFillFlag.ToString());
            PixelSize = new DXFObject((int)HatchGroupCodes.PixelSize, true, "0", "", HatchGroupCodes.PixelSize.ToString());
            Scale = new DXFObject((int)HatchGroupCodes.Scale, true, "0", "", HatchGroupCodes.Scale.ToString());
            Vertices = new System.Collections.Generic.List<DXFVertex>();
            PatternLines = new System.Collections.Generic.List<DXFPatternLine>();
        }

        public override EEntityTypes Type { get; set; }
        
        /// <summary>
        /// All boundary points go into this one list in arrival order; nothing records where one
        /// group started by code 93 ends and the next begins.
        /// </summary>
        public System.Collections.Generic.List<DXFVertex> Vertices { get; set; }

        public DXFObject SolidFillFlag { get; set; }

        public System.Collections.Generic.List<DXFPatternLine> PatternLines { get; set; }

        public DXFObject PixelSize { get; set; }

        public DXFObject Scale { get; set; }

        /// <summary>
        /// Handles one pair. Besides the named HatchGroupCodes cases, literal codes drive two small
        /// state machines: 93 and PixelSize open and close vertex collection, and 53 starts each
        /// pattern line that later codes fill. For example, 93, 10=1, 20=2, 10=3, 20=4, then
        /// PixelSize gives Vertices (1,2) and (3,4). A 10 or 20 outside that window is returned
        /// unclaimed.
        /// </summary>
        public override bool FillEntity(GroupCodeValuePair pair)
        {
            bool bRet = base.FillEntity(pair);
            if (!bRet)
            {
                switch (pair.GroupCode)
                {
                    case (int)HatchGroupCodes.SolidFillFlag:
                        bRet = true;
                        SolidFillFlag.Value = pair.Value;
                        break;
                    // Arms vertex collection with a placeholder vertex that is never added to the
                    // list, so a 20 pair arriving before any 10 writes its Y into this discarded
                    // vertex. Each further 93 does the same again.
                    case 93:
                        m_oCurrentVertex = new DXFVertex();
                        bRet = true;
                        break;
                    // Closes vertex collection before storing the value, so coordinate pairs that
                    // follow are no longer treated as boundary points.
                    case (int)HatchGroupCodes.PixelSize:
                        m_oCurrentVertex = null;
                        bRet = true;
                        PixelSize.Value = pair.Value;
                        break;
                    case (int)HatchGroupCodes.Scale:
                        bRet = true;
                        Scale.Value = pair.Value;
                        break;
                    case 10:
                        // Outside the collection window the method returns false at once, leaving
                        // the pair unclaimed for the caller.
                        if (m_oCurrentVertex == null)
                        {
                            return bRet;
                        }
                        // Each 10 starts a new vertex and appends it, so a following 20 sets that
                        // vertex's Y.
                        m_oCurrentVertex = new DXFVertex();
                        Vertices.Add(m_oCurrentVertex);
                        bRet = true;
                        m_oCurrentVertex.X.Value = pair.Value;
                        break;
                    case 20:
                        if (m_oCurrentVertex == null)
                        {
                            return bRet;
                        }
                        bRet = true;
                        m_oCurrentVertex.Y.Value = pair.Value;
                        break;

                    // Pattern line items

                    case 53:
                        // Each 53 appends a new pattern line and makes it current; its value
                        // becomes the line's angle.
                        m_oCurrentPatternLine = new DXFPatternLine();
                        PatternLines.Add(m_oCurrentPatternLine);
                        bRet = true;
                        // float.Parse uses the invariant culture and throws on text it can't parse.
                        // A file written with '.' decimals reads the same whatever decimal
                        // separator the machine uses.
                        m_oCurrentPatternLine.LineAngle = float.Parse(pair.Value, System.Globalization.CultureInfo.InvariantCulture);
                        break;

                    // Codes 43 to 46 overwrite fields of the current pattern line, so they must
                    // come after a 53. Before the first 53 the field is null and the assignment
                    // throws NullReferenceException.
                    case 43:
                        bRet = true;
                        m_oCurrentPatternLine.BasePointX = float.Parse(pair.Value, System.Globalization.CultureInfo.InvariantCulture);
                        break;
                    case 44:
                        bRet = true;
                        m_oCurrentPatternLine.BasePointY = float.Parse(pair.Value, System.Globalization.CultureInfo.InvariantCulture);
                        break;
                    case 45:
                        bRet = true;
                        m_oCurrentPatternLine.LineOffsetX = float.Parse(pair.Value, System.Globalization.CultureInfo.InvariantCulture);
                        break;
                    case 46:
                        bRet = true;
                        m_oCurrentPatternLine.LineOffsetY = float.Parse(pair.Value, System.Globalization.CultureInfo.InvariantCulture);
                        break;
                    case 49:
                        bRet = true;
                        // Code 49 appends rather than overwrites, so dash lengths keep the order
                        // their pairs arrived in; for example, 49=0.5 then 49=-0.25 gives [0.5,
                        // -0.25].
                        m_oCurrentPatternLine.DashLengths.Add(float.Parse(pair.Value, System.Globalization.CultureInfo.InvariantCulture));
                        break;


                    default:
                        break;
                }
            }
            return bRet;
        }
    }

    /// <summary>
    /// Plain data for one hatch pattern line: angle, base point, offset and dash lengths as floats,
    /// filled directly by DXFHatch.FillEntity.
    /// </summary>
    public class DXFPatternLine
    {
        public float LineAngle;
        public float BasePointX;
        public float BasePointY;
        public float LineOffsetX;
        public float LineOffsetY;
        /// <summary>
        /// Created with the object so that code 49 can append without a null check.
        /// </summary>
        public System.Collections.Generic.List<float> DashLengths = new System.Collections.Generic.List<float>();
        public DXFPatternLine()
        { }
    }

    /// <summary>
    /// Holds one solid: three corner points as X1/Y1, X2/Y2 and X3/Y3 DXFObjects, each created with
    /// true and a "0" string.
    /// </summary>
    internal class DXFSolid : DXFCommonEntity
    {
        public DXFSolid()
        {
            Type = EEntityTypes.Solid;
            X1 = new DXFObject((int)SolidGroupCodes.X1, true, "0", "", SolidGroupCodes.X1.ToString());
            Y1 = new DXFObject((int)SolidGroupCodes.Y1, true, "0", "", SolidGroupCodes.Y1.ToString());
            X2 = new DXFObject((int)SolidGroupCodes.X2, true, "0", "", SolidGroupCodes.X2.ToString());
            Y2 = new DXFObject((int)SolidGroupCodes.Y2, true, "0", "", SolidGroupCodes.Y2.ToString());
            X3 = new DXFObject((int)SolidGroupCodes.X3, true, "0", "", SolidGroupCodes.X3.ToString());
            Y3 = new DXFObject((int)SolidGroupCodes.Y3, true, "0", "", SolidGroupCodes.Y3.ToString());
        }

        public override EEntityTypes Type { get; set; }

        public DXFObject X1 { get; set; }
        public DXFObject Y1 { get; set; }
        public DXFObject X2 { get; set; }
        public DXFObject Y2 { get; set; }
        public DXFObject X3 { get; set; }
        public DXFObject Y3 { get; set; }

        /// <summary>
        /// Base first, then the pair's code is cast to SolidGroupCodes; the cast never throws, even
        /// for undefined codes. Only the six listed codes are stored, and anything else returns
        /// false.
        /// </summary>
        public override bool FillEntity(GroupCodeValuePair pair)
        {
            bool bRet = base.FillEntity(pair);
            if (!bRet)
            {
                switch ((SolidGroupCodes)pair.GroupCode)
                {
                    case SolidGroupCodes.X1:
                        bRet = true;
                        X1.Value = pair.Value;
                        break;
                    case SolidGroupCodes.Y1:
                        bRet = true;
                        Y1.Value = pair.Value;
                        break;
                    case SolidGroupCodes.X2:
                        bRet = true;
                        X2.Value = pair.Value;
                        break;
                    case SolidGroupCodes.Y2:
                        bRet = true;
                        Y2.Value = pair.Value;
                        break;
                    case SolidGroupCodes.X3:
                        bRet = true;
                        X3.Value = pair.Value;
                        break;
                    case SolidGroupCodes.Y3:
                        bRet = true;
                        Y3.Value = pair.Value;
                        break;

                    default:
                        break;
                }
            }
            return bRet;
        }
    }
}
