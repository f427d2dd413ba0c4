/*
 * Holds records from the UCS and VIEW tables of a DXF stream, one object per record, and keeps
 * each group value as a DXFObject. A reader passes a record's group code/value pairs one at a time
 * to FillTable. FillTable copies the value into the DXFObject that the constructor built for that
 * code and reports whether it knew the code. Subclass markers (code 100) are added to a list
 * instead of filling a single field. The constructors must run before any FillTable call, because
 * FillTable writes only into objects they created. UserCoordinateSystemList and ViewList are
 * ArrayLists with indexers that cast elements back to the record type.
 */
using System;

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    //This is for all table groups that usually follow the file format:
    // 0		Code for TABLE
    //Table name (ex. VPORT, LAYER, VIEW, UCS, etc.)
    // 70	Maximum number of table entries this table may have.
    // 0	Code for a table item, the item may have one or more parameters
    //Parameter.....Parameter
    // 0	End of table (TABLE type)

    public class UserCoordinateSystem : ITable
    {
        /// <summary>
        /// Set to ETableCollections.UCS in the constructor and never changed, because Type has no
        /// setter.
        /// </summary>
        private ETableCollections m_eType;
        /// <summary>
        /// Each DXFObject field is created once in the constructor and bound to one group code.
        /// FillTable only updates its Value, so a reference taken before parsing still sees the
        /// parsed value, unless a setter has since swapped the instance.
        /// </summary>
        private DXFObject m_oName;
        private DXFObject m_oStandardFlag;
        private DXFObject m_oEntityHandle;
        private DXFObject m_oSoftPointerHandle;
        /// <summary>
        /// X0/Y0/Z0 take codes 10/20/30, X1..Z1 take 11/21/31, X2..Z2 take 12/22/32 and X3..Z3 take
        /// 13/23/33. The tens digit gives the axis and the units digit gives the point index, so
        /// code 22 is Y of point 2.
        /// </summary>
        private DXFObject m_oX0;
        private DXFObject m_oY0;
        private DXFObject m_oZ0;
        private DXFObject m_oX1;
        private DXFObject m_oY1;
        private DXFObject m_oZ1;
        private DXFObject m_oX2;
        private DXFObject m_oY2;
        private DXFObject m_oZ2;
        private DXFObject m_oX3;
        private DXFObject m_oY3;
        private DXFObject m_oZ3;
        /// <summary>
        /// Bound to code 71. In View, code 71 goes to ViewMode instead, so what a code means
        /// depends on which record class reads it.
        /// </summary>
        private DXFObject m_oOrthographicType;
        /// <summary>
        /// Bound to code 79, which View stores under its OrthographicType property.
        /// </summary>
        private DXFObject m_oOtherCode;
        /// <summary>
        /// Bound to code 146. View binds the same code to UCSElevation.
        /// </summary>
        private DXFObject m_oElevation;
        /// <summary>
        /// Bound to code 346. View binds the same code to UCSBaseHandle.
        /// </summary>
        private DXFObject m_oBaseHandle;
        /// <summary>
        /// Gains one DXFObject for each code-100 pair, in arrival order, so a record with two
        /// markers ends with two entries. This class never clears it.
        /// </summary>
        private System.Collections.ArrayList m_alSubclassMarkers;
        /// <summary>
        /// Builds every field with its group code, a label taken from the enum member name, and
        /// empty strings. Every property is therefore non-null before parsing, and FillTable can
        /// set Value without checking. A field whose code never arrives keeps whatever Value the
        /// DXFObject constructor gave it.
        /// </summary>
        public UserCoordinateSystem()
            : base()
        {
            this.m_eType = ETableCollections.UCS;
            // Must exist before the first code-100 pair reaches FillTable, which adds to it
            // without checking.
            this.m_alSubclassMarkers = new System.Collections.ArrayList();
            this.m_oName = new DXFObject(2, false, "", "", EDXFGroupCodes.Name.ToString());
            this.m_oStandardFlag = new DXFObject(70, false, "", "", EDXFGroupCodes.StandardFlag.ToString());
            this.m_oEntityHandle = new DXFObject(5, false, "", "", EDXFGroupCodes.EntityHandle.ToString());
            this.m_oSoftPointerHandle = new DXFObject(330, false, "", "", EDXFGroupCodes.SoftPointer.ToString());
            // The label passed to each DXFObject comes from ToString on an enum member, so
            // renaming the enum member changes the label.
            this.m_oX0 = new DXFObject(10, false, "", "", EGraphicObjGroupCodes.X0.ToString());
            this.m_oY0 = new DXFObject(20, false, "", "", EGraphicObjGroupCodes.Y0.ToString());
            this.m_oZ0 = new DXFObject(30, false, "", "", EGraphicObjGroupCodes.Z0.ToString());
            this.m_oX1 = new DXFObject(11, false, "", "", EGraphicObjGroupCodes.X1.ToString());
            this.m_oY1 = new DXFObject(21, false, "", "", EGraphicObjGroupCodes.Y1.ToString());
            this.m_oZ1 = new DXFObject(31, false, "", "", EGraphicObjGroupCodes.Z1.ToString());
            this.m_oX2 = new DXFObject(12, false, "", "", EGraphicObjGroupCodes.X2.ToString());
            this.m_oY2 = new DXFObject(22, false, "", "", EGraphicObjGroupCodes.Y2.ToString());
            this.m_oZ2 = new DXFObject(32, false, "", "", EGraphicObjGroupCodes.Z2.ToString());
            this.m_oX3 = new DXFObject(13, false, "", "", EGraphicObjGroupCodes.X3.ToString());
            this.m_oY3 = new DXFObject(23, false, "", "", EGraphicObjGroupCodes.Y3.ToString());
            this.m_oZ3 = new DXFObject(33, false, "", "", EGraphicObjGroupCodes.Z3.ToString());
            // The label comes from EUCSGroupCodes, which holds the codes specific to this table.
            // The common fields above use EDXFGroupCodes and EGraphicObjGroupCodes.
            this.m_oOrthographicType = new DXFObject(71, false, "", "", EUCSGroupCodes.OrthographicType.ToString());
            this.m_oOtherCode = new DXFObject(79, false, "", "", EUCSGroupCodes.OtherCode.ToString());
            this.m_oElevation = new DXFObject(146, false, "", "", EUCSGroupCodes.Elevation.ToString());
            this.m_oBaseHandle = new DXFObject(346, false, "", "", EUCSGroupCodes.BaseHandle.ToString());
        }
        /// <summary>
        /// Read-only. It reports the table kind fixed by the constructor.
        /// </summary>
        public ETableCollections Type
        {
            get { return this.m_eType; }
        }
        /// <summary>
        /// Each setter replaces the whole DXFObject, and later FillTable calls write into the new
        /// instance. If null is assigned here, the next pair with this code throws
        /// NullReferenceException.
        /// </summary>
        public DXFObject Name
        {
            get { return this.m_oName; }
            set { this.m_oName = value; }
        }
        public DXFObject StandardFlag
        {
            get { return this.m_oStandardFlag; }
            set { this.m_oStandardFlag = value; }
        }
        public DXFObject EntityHandle
        {
            get { return this.m_oEntityHandle; }
            set { this.m_oEntityHandle = value; }
        }
        public DXFObject SoftPointerHandle
        {
            get { return this.m_oSoftPointerHandle; }
            set { this.m_oSoftPointerHandle = value; }
        }
        public DXFObject X0
        {
            get { return this.m_oX0; }
            set { this.m_oX0 = value; }
        }
        public DXFObject Y0
        {
            get { return this.m_oY0; }
            set { this.m_oY0 = value; }
        }
        public DXFObject Z0
        {
            get { return this.m_oZ0; }
            set { this.m_oZ0 = value; }
        }
        public DXFObject X1
        {
            get { return this.m_oX1; }
            set { this.m_oX1 = value; }
        }
        public DXFObject Y1
        {
            get { return this.m_oY1; }
            set { this.m_oY1 = value; }
        }
        public DXFObject Z1
        {
            get { return this.m_oZ1; }
            set { this.m_oZ1 = value; }
        }
        public DXFObject X2
        {
            get { return this.m_oX2; }
            set { this.m_oX2 = value; }
        }
        public DXFObject Y2
        {
            get { return this.m_oY2; }
            set { this.m_oY2 = value; }
        }
        public DXFObject Z2
        {
            get { return this.m_oZ2; }
            set { this.m_oZ2 = value; }
        }
        public DXFObject X3
        {
            get { return this.m_oX3; }
            set { this.m_oX3 = value; }
        }
        public DXFObject Y3
        {
            get { return this.m_oY3; }
            set { this.m_oY3 = value; }
        }
        public DXFObject Z3
        {
            get { return this.m_oZ3; }
            set { this.m_oZ3 = value; }
        }
        public DXFObject OrthographicType
        {
            get { return this.m_oOrthographicType; }
            set { this.m_oOrthographicType = value; }
        }
        public DXFObject OtherCode
        {
            get { return this.m_oOtherCode; }
            set { this.m_oOtherCode = value; }
        }
        public DXFObject Elevation
        {
            get { return this.m_oElevation; }
            set { this.m_oElevation = value; }
        }
        public DXFObject BaseHandle
        {
            get { return this.m_oBaseHandle; }
            set { this.m_oBaseHandle = value; }
        }
        /// <summary>
        /// Replacing the list sends later code-100 markers into the new list. If null is assigned,
        /// the next code-100 pair throws NullReferenceException.
        /// </summary>
        public System.Collections.ArrayList SubclassMarkers
        {
            get { return this.m_alSubclassMarkers; }
            set { this.m_alSubclassMarkers = value; }
        }
        /// <summary>
        /// Routes one pair to the field bound to its code and returns true. If this record doesn't
        /// keep the code, for example 0 or a code that only View handles such as 40, it changes
        /// nothing and returns false. A repeated code overwrites: pairs (10, 1.0) then (10, 2.0)
        /// leave X0 holding 2.0. Only the pair's Value is copied; the pair itself is not kept.
        /// </summary>
        public bool FillTable(GroupCodeValuePair pair)
        {
            // This flag is the only sign of an unknown code. Nothing is thrown or logged for it.
            bool lv_bFound = false;
            switch (pair.GroupCode)
            {
                // Cases are independent and each ends in break, so the order of the cases doesn't
                // matter. Only the code number picks the target field.
                case 2:
                    {
                        lv_bFound = true;
                        this.m_oName.Value = pair.Value;
                        break;
                    }
                case 70:
                    {
                        lv_bFound = true;
                        this.m_oStandardFlag.Value = pair.Value;
                        break;
                    }
                case 5:
                    {
                        lv_bFound = true;
                        this.m_oEntityHandle.Value = pair.Value;
                        break;
                    }
                case 330:
                    {
                        lv_bFound = true;
                        this.m_oSoftPointerHandle.Value = pair.Value;
                        break;
                    }
                // Unlike every other code, markers accumulate. A new DXFObject is created for each
                // pair rather than overwriting a field, so no marker is lost when several arrive.
                case 100:
                    {
                        lv_bFound = true;
                        DXFObject lv_oSubclassMarker = new DXFObject(100, false, "", "", "SubclassMarker");
                        lv_oSubclassMarker.Value = pair.Value;
                        this.m_alSubclassMarkers.Add(lv_oSubclassMarker);
                        break;
                    }
                // The coordinate cases from here to code 33 store each axis on its own. A point
                // with only X and Y supplied keeps its earlier Z value.
                case 10:
                    {
                        lv_bFound = true;
                        this.m_oX0.Value = pair.Value;
                        break;
                    }
                case 20:
                    {
                        lv_bFound = true;
                        this.m_oY0.Value = pair.Value;
                        break;
                    }
                case 30:
                    {
                        lv_bFound = true;
                        this.m_oZ0.Value = pair.Value;
                        break;
                    }
                case 11:
                    {
                        lv_bFound = true;
                        this.m_oX1.Value = pair.Value;
                        break;
                    }
                case 21:
                    {
                        lv_bFound = true;
                        this.m_oY1.Value = pair.Value;
                        break;
                    }
                case 31:
                    {
                        lv_bFound = true;
                        this.m_oZ1.Value = pair.Value;
                        break;
                    }
                case 12:
                    {
                        lv_bFound = true;
                        this.m_oX2.Value = pair.Value;
                        break;
                    }
                case 22:
                    {
                        lv_bFound = true;
                        this.m_oY2.Value = pair.Value;
                        break;
                    }
                case 32:
                    {
                        lv_bFound = true;
                        this.m_oZ2.Value = pair.Value;
                        break;
                    }
                case 13:
                    {
                        lv_bFound = true;
                        this.m_oX3.Value = pair.Value;
                        break;
                    }
                case 23:
                    {
                        lv_bFound = true;
                        this.m_oY3.Value = pair.Value;
                        break;
                    }
                case 33:
                    {
                        lv_bFound = true;
                        this.m_oZ3.Value = pair.Value;
                        break;
                    }
                // Code 71 is stored here as OrthographicType. The same code means ViewMode when
                // View parses it.
                case 71:
                    {
                        lv_bFound = true;
                        this.m_oOrthographicType.Value = pair.Value;
                        break;
                    }
                // Code 79 is stored in OtherCode. View routes code 79 to its orthographic field
                // instead.
                case 79:
                    {
                        lv_bFound = true;
                        this.m_oOtherCode.Value = pair.Value;
                        break;
                    }
                case 146:
                    {
                        lv_bFound = true;
                        this.m_oElevation.Value = pair.Value;
                        break;
                    }
                // Code 346 is the last code this record accepts. Any code not listed above falls
                // out of the switch with the flag still false.
                case 346:
                    {
                        lv_bFound = true;
                        this.m_oBaseHandle.Value = pair.Value;
                        break;
                    }
            }
            // Returns true exactly when one of the cases above ran.
            return lv_bFound;
        }
    }
    /// <summary>
    /// Adds only a typed indexer. Add, Insert and the other members are inherited from ArrayList
    /// and accept any object, so it is up to the caller to store only UserCoordinateSystem items.
    /// </summary>
    public class UserCoordinateSystemList : System.Collections.ArrayList
    {
        /// <summary>
        /// Hides ArrayList's object indexer only when accessed through this type. The getter casts,
        /// so an element of another type throws InvalidCastException, and an index outside
        /// 0..Count-1 throws ArgumentOutOfRangeException from ArrayList.
        /// </summary>
        public UserCoordinateSystem this[int indexin]
        {
            get
            { return ((UserCoordinateSystem)(base[indexin])); }
            // Replaces an existing slot only. It can't append, so the list must be grown with Add
            // first.
            set
            { base[indexin] = value; }
        }
    }
    /// <summary>
    /// Uses the same one-field-per-group-code design as UserCoordinateSystem for a VIEW record. It
    /// holds view points, size, lens and clipping values, render settings, and a second set of
    /// point coordinates under codes 110 to 132.
    /// </summary>
    public class View : ITable
    {
        private ETableCollections m_eType;
        private DXFObject m_oName;
        private DXFObject m_oStandardFlag;
        private DXFObject m_oEntityHandle;
        private DXFObject m_oSoftPointerHandle;
        /// <summary>
        /// Point 0 keeps only X and Y (codes 10 and 20). No field takes code 30, so FillTable
        /// returns false for it, while points 1 and 2 also take Z through codes 31 and 32.
        /// </summary>
        private DXFObject m_oX0;
        private DXFObject m_oY0;
        private DXFObject m_oX1;
        private DXFObject m_oY1;
        private DXFObject m_oZ1;
        private DXFObject m_oX2;
        private DXFObject m_oY2;
        private DXFObject m_oZ2;
        /// <summary>
        /// Codes 40 to 44 fill height, width, lens length and the two clipping values in that
        /// order. Code 50 fills TwistAngle.
        /// </summary>
        private DXFObject m_oViewHeight;
        private DXFObject m_oViewWidth;
        private DXFObject m_oLensLength;
        private DXFObject m_oFrontClipping;
        private DXFObject m_oBackClipping;
        private DXFObject m_oTwistAngle;
        /// <summary>
        /// Code 71 goes here, whereas UserCoordinateSystem stores code 71 as OrthographicType. Code
        /// 281 fills RenderMode, and code 72 fills AssociatedUCS.
        /// </summary>
        private DXFObject m_oViewMode;
        private DXFObject m_oRenderMode;
        private DXFObject m_oAssociatedUCS;
        /// <summary>
        /// The _UCS points use 100 plus the usual coordinate code. 110/120/130 are X/Y/Z of point
        /// 0, 111/121/131 are point 1, and 112/122/132 are point 2, so code 121 is Y of point 1.
        /// </summary>
        private DXFObject m_oX0_UCS;
        private DXFObject m_oY0_UCS;
        private DXFObject m_oZ0_UCS;
        private DXFObject m_oX1_UCS;
        private DXFObject m_oY1_UCS;
        private DXFObject m_oZ1_UCS;
        private DXFObject m_oX2_UCS;
        private DXFObject m_oY2_UCS;
        private DXFObject m_oZ2_UCS;
        /// <summary>
        /// Public through the OrthographicType property even though the field name differs. It is
        /// bound to code 79, unlike UserCoordinateSystem, which uses code 71 for its orthographic
        /// type.
        /// </summary>
        private DXFObject m_oOrthographics;
        private DXFObject m_oUCSElevation;
        /// <summary>
        /// Code 345 fills UCSHandle and code 346 fills UCSBaseHandle. Both are handle-style values
        /// stored as raw pair values, not resolved to other records.
        /// </summary>
        private DXFObject m_oUCSHandle;
        private DXFObject m_oUCSBaseHandle;
        private System.Collections.ArrayList m_alSubclassMarkers;
        /// <summary>
        /// Like the UCS constructor, it creates every field non-null so that FillTable can assign
        /// Value directly. Any field whose code never arrives keeps the DXFObject constructor's
        /// initial Value.
        /// </summary>
        public View()
            : base()
        {
            this.m_eType = ETableCollections.View;
            // Must be created before FillTable sees a code-100 pair, which adds to this list.
            this.m_alSubclassMarkers = new System.Collections.ArrayList();
            this.m_oName = new DXFObject(2, false, "", "", EDXFGroupCodes.Name.ToString());
            this.m_oStandardFlag = new DXFObject(70, false, "", "", EDXFGroupCodes.StandardFlag.ToString());
            this.m_oEntityHandle = new DXFObject(5, false, "", "", EDXFGroupCodes.EntityHandle.ToString());
            this.m_oSoftPointerHandle = new DXFObject(330, false, "", "", EDXFGroupCodes.SoftPointer.ToString());
            this.m_oX0 = new DXFObject(10, false, "", "", EGraphicObjGroupCodes.X0.ToString());
            this.m_oY0 = new DXFObject(20, false, "", "", EGraphicObjGroupCodes.Y0.ToString());
            this.m_oX1 = new DXFObject(11, false, "", "", EGraphicObjGroupCodes.X1.ToString());
            this.m_oY1 = new DXFObject(21, false, "", "", EGraphicObjGroupCodes.Y1.ToString());
            this.m_oZ1 = new DXFObject(31, false, "", "", EGraphicObjGroupCodes.Z1.ToString());
            this.m_oX2 = new DXFObject(12, false, "", "", EGraphicObjGroupCodes.X2.ToString());
            this.m_oY2 = new DXFObject(22, false, "", "", EGraphicObjGroupCodes.Y2.ToString());
            this.m_oZ2 = new DXFObject(32, false, "", "", EGraphicObjGroupCodes.Z2.ToString());
            this.m_oViewHeight = new DXFObject(40, false, "", "", EViewGroupCodes.ViewHeight.ToString());
            this.m_oViewWidth = new DXFObject(41, false, "", "", EViewGroupCodes.ViewWidth.ToString());
            this.m_oLensLength = new DXFObject(42, false, "", "", EViewGroupCodes.LensLength.ToString());
            this.m_oFrontClipping = new DXFObject(43, false, "", "", EViewGroupCodes.FrontClipping.ToString());
            this.m_oBackClipping = new DXFObject(44, false, "", "", EViewGroupCodes.BackClipping.ToString());
            this.m_oTwistAngle = new DXFObject(50, false, "", "", EViewGroupCodes.TwistAngle.ToString());
            this.m_oViewMode = new DXFObject(71, false, "", "", EViewGroupCodes.ViewMode.ToString());
            this.m_oRenderMode = new DXFObject(281, false, "", "", EViewGroupCodes.RenderMode.ToString());
            this.m_oAssociatedUCS = new DXFObject(72, false, "", "", EViewGroupCodes.AssociatedUCS.ToString());
            this.m_oX0_UCS = new DXFObject(110, false, "", "", EViewGroupCodes.X0_UCS.ToString());
            this.m_oY0_UCS = new DXFObject(120, false, "", "", EViewGroupCodes.Y0_UCS.ToString());
            this.m_oZ0_UCS = new DXFObject(130, false, "", "", EViewGroupCodes.Z0_UCS.ToString());
            this.m_oX1_UCS = new DXFObject(111, false, "", "", EViewGroupCodes.X1_UCS.ToString());
            this.m_oY1_UCS = new DXFObject(121, false, "", "", EViewGroupCodes.Y1_UCS.ToString());
            this.m_oZ1_UCS = new DXFObject(131, false, "", "", EViewGroupCodes.Z1_UCS.ToString());
            this.m_oX2_UCS = new DXFObject(112, false, "", "", EViewGroupCodes.X2_UCS.ToString());
            this.m_oY2_UCS = new DXFObject(122, false, "", "", EViewGroupCodes.Y2_UCS.ToString());
            this.m_oZ2_UCS = new DXFObject(132, false, "", "", EViewGroupCodes.Z2_UCS.ToString());
            // The label comes from EViewGroupCodes.OrthographicType, which matches the property
            // name rather than the field name.
            this.m_oOrthographics = new DXFObject(79, false, "", "", EViewGroupCodes.OrthographicType.ToString());
            this.m_oUCSElevation = new DXFObject(146, false, "", "", EViewGroupCodes.UCSElevation.ToString());
            this.m_oUCSHandle = new DXFObject(345, false, "", "", EViewGroupCodes.UCSHandle.ToString());
            this.m_oUCSBaseHandle = new DXFObject(346, false, "", "", EViewGroupCodes.UCSBaseHandle.ToString());
        }
        /// <summary>
        /// Read-only. It always returns ETableCollections.View, set by the constructor.
        /// </summary>
        public ETableCollections Type
        {
            get { return this.m_eType; }
        }
        /// <summary>
        /// The setters here work like those in UserCoordinateSystem: swapping an instance redirects
        /// later FillTable writes, and null makes that code throw on its next pair.
        /// </summary>
        public DXFObject Name
        {
            get { return this.m_oName; }
            set { this.m_oName = value; }
        }
        public DXFObject StandardFlag
        {
            get { return this.m_oStandardFlag; }
            set { this.m_oStandardFlag = value; }
        }
        public DXFObject EntityHandle
        {
            get { return this.m_oEntityHandle; }
            set { this.m_oEntityHandle = value; }
        }
        public DXFObject SoftPointerHandle
        {
            get { return this.m_oSoftPointerHandle; }
            set { this.m_oSoftPointerHandle = value; }
        }
        public DXFObject X0
        {
            get { return this.m_oX0; }
            set { this.m_oX0 = value; }
        }
        public DXFObject Y0
        {
            get { return this.m_oY0; }
            set { this.m_oY0 = value; }
        }
        public DXFObject X1
        {
            get { return this.m_oX1; }
            set { this.m_oX1 = value; }
        }
        public DXFObject Y1
        {
            get { return this.m_oY1; }
            set { this.m_oY1 = value; }
        }
        public DXFObject Z1
        {
            get { return this.m_oZ1; }
            set { this.m_oZ1 = value; }
        }
        public DXFObject X2
        {
            get { return this.m_oX2; }
            set { this.m_oX2 = value; }
        }
        public DXFObject Y2
        {
            get { return this.m_oY2; }
            set { this.m_oY2 = value; }
        }
        public DXFObject Z2
        {
            get { return this.m_oZ2; }
            set { this.m_oZ2 = value; }
        }
        public DXFObject ViewHeight
        {
            get { return this.m_oViewHeight; }
            set { this.m_oViewHeight = value; }
        }
        public DXFObject ViewWidth
        {
            get { return this.m_oViewWidth; }
            set { this.m_oViewWidth = value; }
        }
        public DXFObject LensLength
        {
            get { return this.m_oLensLength; }
            set { this.m_oLensLength = value; }
        }
        public DXFObject FrontClipping
        {
            get { return this.m_oFrontClipping; }
            set { this.m_oFrontClipping = value; }
        }
        public DXFObject BackClipping
        {
            get { return this.m_oBackClipping; }
            set { this.m_oBackClipping = value; }
        }
        public DXFObject TwistAngle
        {
            get { return this.m_oTwistAngle; }
            set { this.m_oTwistAngle = value; }
        }
        public DXFObject ViewMode
        {
            get { return this.m_oViewMode; }
            set { this.m_oViewMode = value; }
        }
        public DXFObject RenderMode
        {
            get { return this.m_oRenderMode; }
            set { this.m_oRenderMode = value; }
        }
        public DXFObject AssociatedUCS
        {
            get { return this.m_oAssociatedUCS; }
            set { this.m_oAssociatedUCS = value; }
        }
        public DXFObject X0_UCS
        {
            get { return this.m_oX0_UCS; }
            set { this.m_oX0_UCS = value; }
        }
        public DXFObject Y0_UCS
        {
            get { return this.m_oY0_UCS; }
            set { this.m_oY0_UCS = value; }
        }
        public DXFObject Z0_UCS
        {
            get { return this.m_oZ0_UCS; }
            set { this.m_oZ0_UCS = value; }
        }
        public DXFObject X1_UCS
        {
            get { return this.m_oX1_UCS; }
            set { this.m_oX1_UCS = value; }
        }
        public DXFObject Y1_UCS
        {
            get { return this.m_oY1_UCS; }
            set { this.m_oY1_UCS = value; }
        }
        public DXFObject Z1_UCS
        {
            get { return this.m_oZ1_UCS; }
            set { this.m_oZ1_UCS = value; }
        }
        public DXFObject X2_UCS
        {
            get { return this.m_oX2_UCS; }
            set { this.m_oX2_UCS = value; }
        }
        public DXFObject Y2_UCS
        {
            get { return this.m_oY2_UCS; }
            set { this.m_oY2_UCS = value; }
        }
        public DXFObject Z2_UCS
        {
            get { return this.m_oZ2_UCS; }
            set { this.m_oZ2_UCS = value; }
        }
        /// <summary>
        /// The only property whose name doesn't follow its field name. It reads and writes
        /// m_oOrthographics, which code 79 fills.
        /// </summary>
        public DXFObject OrthographicType
        {
            get { return this.m_oOrthographics; }
            set { this.m_oOrthographics = value; }
        }
        public DXFObject UCSElevation
        {
            get { return this.m_oUCSElevation; }
            set { this.m_oUCSElevation = value; }
        }
        public DXFObject UCSHandle
        {
            get { return this.m_oUCSHandle; }
            set { this.m_oUCSHandle = value; }
        }
        public DXFObject UCSBaseHandle
        {
            get { return this.m_oUCSBaseHandle; }
            set { this.m_oUCSBaseHandle = value; }
        }
        /// <summary>
        /// Replacing or nulling this list has the same effect as in UserCoordinateSystem: later
        /// markers go to the new list, or null throws on code 100.
        /// </summary>
        public System.Collections.ArrayList SubclassMarkers
        {
            get { return this.m_alSubclassMarkers; }
            set { this.m_alSubclassMarkers = value; }
        }
        /// <summary>
        /// Same contract as UserCoordinateSystem.FillTable, applied to View's codes. For example,
        /// 40 fills ViewHeight here but returns false there, while 13, 23, 33 and 30 return false
        /// here. A repeated code keeps the last value seen.
        /// </summary>
        public bool FillTable(GroupCodeValuePair pair)
        {
            // Set to true only inside a matching case, so an unknown code leaves the record
            // unchanged and yields false.
            bool lv_bFound = false;
            switch (pair.GroupCode)
            {
                case 2:
                    {
                        lv_bFound = true;
                        this.m_oName.Value = pair.Value;
                        break;
                    }
                case 70:
                    {
                        lv_bFound = true;
                        this.m_oStandardFlag.Value = pair.Value;
                        break;
                    }
                case 5:
                    {
                        lv_bFound = true;
                        this.m_oEntityHandle.Value = pair.Value;
                        break;
                    }
                case 330:
                    {
                        lv_bFound = true;
                        this.m_oSoftPointerHandle.Value = pair.Value;
                        break;
                    }
                // Each marker becomes its own new DXFObject added to the list, so repeated
                // code-100 pairs are all kept in order.
                case 100:
                    {
                        lv_bFound = true;
                        DXFObject lv_oSubclassMarker = new DXFObject(100, false, "", "", "SubclassMarker");
                        lv_oSubclassMarker.Value = pair.Value;
                        this.m_alSubclassMarkers.Add(lv_oSubclassMarker);
                        break;
                    }
                // No case follows for code 30, so only codes 10 and 20 fill point 0 in this class.
                case 10:
                    {
                        lv_bFound = true;
                        this.m_oX0.Value = pair.Value;
                        break;
                    }
                case 20:
                    {
                        lv_bFound = true;
                        this.m_oY0.Value = pair.Value;
                        break;
                    }
                case 11:
                    {
                        lv_bFound = true;
                        this.m_oX1.Value = pair.Value;
                        break;
                    }
                case 21:
                    {
                        lv_bFound = true;
                        this.m_oY1.Value = pair.Value;
                        break;
                    }
                case 31:
                    {
                        lv_bFound = true;
                        this.m_oZ1.Value = pair.Value;
                        break;
                    }
                case 12:
                    {
                        lv_bFound = true;
                        this.m_oX2.Value = pair.Value;
                        break;
                    }
                case 22:
                    {
                        lv_bFound = true;
                        this.m_oY2.Value = pair.Value;
                        break;
                    }
                case 32:
                    {
                        lv_bFound = true;
                        this.m_oZ2.Value = pair.Value;
                        break;
                    }
                // Codes 40 to 44 are the values that only this record accepts among the shared
                // numbering. UserCoordinateSystem ignores them.
                case 40:
                    {
                        lv_bFound = true;
                        this.m_oViewHeight.Value = pair.Value;
                        break;
                    }
                case 41:
                    {
                        lv_bFound = true;
                        this.m_oViewWidth.Value = pair.Value;
                        break;
                    }
                case 42:
                    {
                        lv_bFound = true;
                        this.m_oLensLength.Value = pair.Value;
                        break;
                    }
                case 43:
                    {
                        lv_bFound = true;
                        this.m_oFrontClipping.Value = pair.Value;
                        break;
                    }
                case 44:
                    {
                        lv_bFound = true;
                        this.m_oBackClipping.Value = pair.Value;
                        break;
                    }
                case 50:
                    {
                        lv_bFound = true;
                        this.m_oTwistAngle.Value = pair.Value;
                        break;
                    }
                // Code 71 is read as ViewMode here. The same number is OrthographicType in
                // UserCoordinateSystem.
                case 71:
                    {
                        lv_bFound = true;
                        this.m_oViewMode.Value = pair.Value;
                        break;
                    }
                case 281:
                    {
                        lv_bFound = true;
                        this.m_oRenderMode.Value = pair.Value;
                        break;
                    }
                case 72:
                    {
                        lv_bFound = true;
                        this.m_oAssociatedUCS.Value = pair.Value;
                        break;
                    }
                // From here to code 132 each case fills one axis of the _UCS points. A missing
                // axis keeps its earlier value, so a partial point can mix old and new
                // coordinates.
                case 110:
                    {
                        lv_bFound = true;
                        this.m_oX0_UCS.Value = pair.Value;
                        break;
                    }
                case 120:
                    {
                        lv_bFound = true;
                        this.m_oY0_UCS.Value = pair.Value;
                        break;
                    }
                case 130:
                    {
                        lv_bFound = true;
                        this.m_oZ0_UCS.Value = pair.Value;
                        break;
                    }
                case 111:
                    {
                        lv_bFound = true;
                        this.m_oX1_UCS.Value = pair.Value;
                        break;
                    }
                case 121:
                    {
                        lv_bFound = true;
                        this.m_oY1_UCS.Value = pair.Value;
                        break;
                    }
                case 131:
                    {
                        lv_bFound = true;
                        this.m_oZ1_UCS.Value = pair.Value;
                        break;
                    }
                case 112:
                    {
                        lv_bFound = true;
                        this.m_oX2_UCS.Value = pair.Value;
                        break;
                    }
                case 122:
                    {
                        lv_bFound = true;
                        this.m_oY2_UCS.Value = pair.Value;
                        break;
                    }
                case 132:
                    {
                        lv_bFound = true;
                        this.m_oZ2_UCS.Value = pair.Value;
                        break;
                    }
                // Code 79 goes to the field behind the OrthographicType property.
                case 79:
                    {
                        lv_bFound = true;
                        this.m_oOrthographics.Value = pair.Value;
                        break;
                    }
                case 146:
                    {
                        lv_bFound = true;
                        this.m_oUCSElevation.Value = pair.Value;
                        break;
                    }
                // Code 345 appears only in View. UserCoordinateSystem returns false for it.
                case 345:
                    {
                        lv_bFound = true;
                        this.m_oUCSHandle.Value = pair.Value;
                        break;
                    }
                case 346:
                    {
                        lv_bFound = true;
                        this.m_oUCSBaseHandle.Value = pair.Value;
                        break;
                    }
            }
            // True means one case above stored the value, and false means the pair was ignored.
            return lv_bFound;
        }
    }
    /// <summary>
    /// Typed view of an ArrayList for View records. Only the indexer is typed, so elements added
    /// through inherited members aren't checked.
    /// </summary>
    public class ViewList : System.Collections.ArrayList
    {
        /// <summary>
        /// Accessed through this type, it casts each element to View, so a stored object of another
        /// type throws InvalidCastException on read. Indices outside 0..Count-1 throw
        /// ArgumentOutOfRangeException.
        /// </summary>
        public View this[int indexin]
        {
            get
            { return ((View)(base[indexin])); }
            // Overwrites an existing slot only and doesn't grow the list. Use Add to append.
            set
            { base[indexin] = value; }
        }
    }
}
