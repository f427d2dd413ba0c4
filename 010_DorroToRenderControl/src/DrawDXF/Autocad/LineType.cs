/*
 * Holds one line type table entry as seventeen single-value DXFObjects, each tagged with the group
 * code that fills it, plus a list of subclass markers. Besides the name, flags, text and handles,
 * most fields describe the line pattern: element count, total length, dash lengths, scale,
 * rotation and offsets. The constructor builds every DXFObject up front. FillTable then receives
 * group code/value pairs one at a time and writes each into the matching field. Because each
 * pattern value has a single slot, a record keeps only the last value seen for each code.
 */
using System;
using System.Collections; 

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class LineType : ITable
    {
	
        // field definitions...
        private ETableCollections	m_eType;			
        private DXFObject			m_oName;
        private DXFObject			m_oStandardFlag;
        private DXFObject			m_oDescriptiveText;
        private DXFObject			m_oTextString;
        private DXFObject			m_oEntityHandle;
        private DXFObject			m_oSoftPointerHandle;
        private DXFObject			m_oAlignmentCode;
        /// <summary>
        /// The element count (code 73) is stored as received. Nothing in this class checks it
        /// against how many dash lengths arrived.
        /// </summary>
        private DXFObject			m_oNumberElements;
        private DXFObject			m_oTotalPatternLength;
        /// <summary>
        /// One slot only: each code 49 pair replaces the previous one. After pairs 49=0.5 and
        /// 49=-0.25, only -0.25 remains.
        /// </summary>
        private DXFObject			m_oDashDotSpaceLength;
        private DXFObject			m_oComplexElement;
        private DXFObject			m_oShapeNumber;
        /// <summary>
        /// Filled from code 340, the same code that BlockRecord and DimensionStyle store as a hard
        /// pointer handle.
        /// </summary>
        private DXFObject			m_oPointerToStyleObj;
        private DXFObject			m_oScaleValue;
        private DXFObject			m_oRotationValue;
        /// <summary>
        /// The X and Y offsets come from codes 44 and 45. Like the scale and rotation fields, each
        /// holds one value.
        /// </summary>
        private DXFObject			m_oXOffset;
        private DXFObject			m_oYOffset;
        private ArrayList			m_alSubclassMarkers;




        /// <summary>
        /// Type is fixed to LType. The name, flag, text and handle objects take labels from
        /// EDXFGroupCodes, and the pattern fields use ELineTypeGroupCodes names. Each code given
        /// here matches a case in FillTable.
        /// </summary>
        public LineType()
        {
            m_eType = ETableCollections.LType;
            m_alSubclassMarkers = new ArrayList();

            m_oName = new DXFObject(2, false, "", "", EDXFGroupCodes.Name.ToString());
            m_oStandardFlag = new DXFObject(70, false, "", "", EDXFGroupCodes.StandardFlag.ToString());
            // Code 3 is labelled with the OtherName1 member name and code 9 with DXFVariableName.
            // The labels are the enum member names as strings.
            m_oDescriptiveText = new DXFObject(3, false, "", "", EDXFGroupCodes.OtherName1.ToString());
            m_oTextString = new DXFObject(9, false, "", "", EDXFGroupCodes.DXFVariableName.ToString());
            m_oEntityHandle = new DXFObject(5, false, "", "", EDXFGroupCodes.EntityHandle.ToString());
            m_oSoftPointerHandle = new DXFObject(330, false, "", "", EDXFGroupCodes.SoftPointer.ToString());
            m_oAlignmentCode = new DXFObject(72, false, "", "", ELineTypeGroupCodes.AlignmentCode.ToString());
            m_oNumberElements = new DXFObject(73, false, "", "", ELineTypeGroupCodes.NumberElememts.ToString());
            m_oTotalPatternLength = new DXFObject(40, false, "", "", ELineTypeGroupCodes.TotalPatternLength.ToString());
            m_oDashDotSpaceLength = new DXFObject(49, false, "", "", ELineTypeGroupCodes.DashDotSpaceLength.ToString());
            m_oComplexElement = new DXFObject(74, false, "", "", ELineTypeGroupCodes.ComplexElementType.ToString());
            m_oShapeNumber = new DXFObject(75, false, "", "", ELineTypeGroupCodes.ShapeNumber.ToString());
            m_oPointerToStyleObj = new DXFObject(340, false, "", "", ELineTypeGroupCodes.PointerToStyleObj.ToString());
            m_oScaleValue = new DXFObject(46, false, "", "", ELineTypeGroupCodes.ScaleValue.ToString());
            m_oRotationValue = new DXFObject(50, false, "", "", ELineTypeGroupCodes.RotationValue.ToString());
            m_oXOffset = new DXFObject(44, false, "", "", ELineTypeGroupCodes.XOffset.ToString());
            m_oYOffset = new DXFObject(45, false, "", "", ELineTypeGroupCodes.YOffset.ToString());

        }



        /// <summary>
        /// Read-only; set once in the constructor, so a LineType always reports LType.
        /// </summary>
        public ETableCollections Type
        {
            get { return m_eType; }
        }

        public DXFObject Name
        {
            get { return m_oName; }
            set { m_oName = value; }
        } 
		
        public DXFObject StandardFlag
        {
            set { m_oStandardFlag = value; }
            get { return m_oStandardFlag; }
        }
        
        public DXFObject DescriptiveText
        {
            set { m_oDescriptiveText = value; }
            get { return m_oDescriptiveText;}
        } 
        
        public DXFObject TextString
        {
            set { m_oTextString = value; }
            get { return m_oTextString; }
        } 
		
        public DXFObject EntityHandle
        {
            set { m_oEntityHandle = value; }
            get { return m_oEntityHandle; }
        }
        
		public DXFObject SoftPointerHandle
        {
            set { m_oSoftPointerHandle = value; }
            get { return m_oSoftPointerHandle; }
        }
        
		public DXFObject AlignmentCode
        {
            set { m_oAlignmentCode = value; }
            get { return m_oAlignmentCode; }
        }
        
		public DXFObject NumberElements
        {
            set { m_oNumberElements = value; }
            get { return m_oNumberElements; }
        }
        
		public DXFObject TotalPatternLength
        {
            set { m_oTotalPatternLength = value; }
            get { return m_oTotalPatternLength; }
        }
        
		public DXFObject DashDotSpaceLength
        {
            set { m_oDashDotSpaceLength = value; }
            get { return m_oDashDotSpaceLength; }
        }
        
		public DXFObject ComplexElement
        {
            set { m_oComplexElement = value; }
            get { return m_oComplexElement; }
        }
        
		public DXFObject ShapeNumber
        {
            set { m_oShapeNumber = value; }
            get { return m_oShapeNumber; }
        }
        
		public DXFObject PointerToStyleObj
        {
            set { m_oPointerToStyleObj = value; }
            get { return m_oPointerToStyleObj; }
        }

        public DXFObject ScaleValue
        {
            set { m_oScaleValue = value; }
            get { return m_oScaleValue; }
        }

        public DXFObject RotationValue
        {
            set { m_oRotationValue = value; }
            get { return m_oRotationValue; }
        }
        
		public DXFObject XOffset
        {
            set { m_oXOffset = value; }
            get { return m_oXOffset; }
        }
        
		public DXFObject YOffset
        {
            set { m_oYOffset = value; }
            get { return m_oYOffset; }
        } 	
	
        /// <summary>
        /// Returns the live list that FillTable appends to. Replacing it redirects later code 100
        /// pairs to the new list.
        /// </summary>
        public ArrayList SubclassMarkers
        {
            get { return m_alSubclassMarkers; }
            set { m_alSubclassMarkers = value; }
        }	
	
	
	
        /// <summary>
        /// Switches on pair.GroupCode and assigns pair.Value to the one field tagged with that
        /// code, then returns true. Codes outside the eighteen cases leave the record as it was and
        /// return false. For example, (3, Dashed) sets DescriptiveText. Then (73, 2), (40, 0.75),
        /// (49, 0.5) and (49, -0.25) leave NumberElements 2, TotalPatternLength 0.75 and
        /// DashDotSpaceLength -0.25, all calls returning true.
        /// </summary>
        public bool FillTable(GroupCodeValuePair pair)
        {
            // first initialize local variables to function...
            bool bFlagFoundPair = false;
	        //' Step through the possible paramcodes assigning the correct objects
            switch (pair.GroupCode)
	        {
                case 2:
                    bFlagFoundPair = true;
                    m_oName.Value = pair.Value;
                    break;
                case 70:
                    bFlagFoundPair = true;
                    m_oStandardFlag.Value = pair.Value;
                    break;
                case 3:
                    bFlagFoundPair = true;
                    m_oDescriptiveText.Value = pair.Value;
                    break;
                case 9:
                    bFlagFoundPair = true;
                    m_oTextString.Value = pair.Value;
                    break;
                case 5:
                    bFlagFoundPair = true;
                    m_oEntityHandle.Value = pair.Value;
                    break;
                case 330:
                    bFlagFoundPair = true;
                    m_oSoftPointerHandle.Value = pair.Value;
                    break;
                case 72:
                    bFlagFoundPair = true;
                    m_oAlignmentCode.Value = pair.Value;
                    break;
                case 73:
                    bFlagFoundPair = true;
                    m_oNumberElements.Value = pair.Value;
                    break;
                case 40:
                    bFlagFoundPair = true;
                    m_oTotalPatternLength.Value = pair.Value;
                    break;
                // Each 49 pair overwrites the last, so only the final dash or space length
                // received is kept.
                case 49:
                    bFlagFoundPair = true;
                    m_oDashDotSpaceLength.Value = pair.Value;
                    break;
                case 74:
                    bFlagFoundPair = true;
                    m_oComplexElement.Value = pair.Value;
                    break;
                case 75:
                    bFlagFoundPair = true;
                    m_oShapeNumber.Value = pair.Value;
                    break;
                // Here code 340 fills PointerToStyleObj; a LineType has no separate hard pointer
                // field.
                case 340:
                    bFlagFoundPair = true;
                    m_oPointerToStyleObj.Value = pair.Value;
                    break;
                // Scale, rotation and offsets (46, 50, 44, 45) are single slots too, so each keeps
                // the last value received.
                case 46:
                    bFlagFoundPair = true;
                    m_oScaleValue.Value = pair.Value;
                    break;
                case 50:
                    bFlagFoundPair = true;
                    m_oRotationValue.Value = pair.Value;
                    break;
                case 44:
                    bFlagFoundPair = true;
                    m_oXOffset.Value = pair.Value;
                    break;
                case 45:
                    bFlagFoundPair = true;
                    m_oYOffset.Value = pair.Value;
                    break;
                // Each code 100 pair becomes a new DXFObject appended to the marker list. Repeated
                // markers are all kept in arrival order rather than overwritten.
                case 100:
                    bFlagFoundPair = true;
                    DXFObject tmpObj = new DXFObject(100, false, "", "", "SubclassMarker");
                    tmpObj.Value = pair.Value;
                    m_alSubclassMarkers.Add(tmpObj);
                    break;
            }

            return bFlagFoundPair;
        }
    }
}
