/*
 * Holds one text style table entry as eleven single-value DXFObjects, each tagged with the group
 * code that fills it, plus a list of subclass markers. Besides name, flag and handles, the fields
 * cover the primary and big font files, fixed height, width factor, oblique angle, generation flag
 * and last height used. The constructor creates every object. FillTable then takes group
 * code/value pairs one at a time, writes each into the field carrying that code and reports
 * whether the code matched.
 */
using System;
using System.Collections; 

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class TextStyle : ITable
    {
	
        // field definitions...
        private ETableCollections	m_eType;			
        private DXFObject			m_oName;
        private DXFObject			m_oStandardFlag;
        /// <summary>
        /// Codes 3 and 4 fill the primary and big font file names. Their labels are the OtherName1
        /// and OtherName2 enum member names.
        /// </summary>
        private DXFObject			m_oPrimaryFontFile;
        private DXFObject			m_oBigFontFile;
        private DXFObject			m_oEntityHandle;
        private DXFObject			m_oSoftPointerHandle;
        /// <summary>
        /// Fixed height (40) and last height used (42) are separate slots, so a pair with code 42
        /// never touches FixedTextHeight.
        /// </summary>
        private DXFObject			m_oFixedTextHeight;
        private DXFObject			m_oWidthFactor;
        private DXFObject			m_oObliqueAngle;
        private DXFObject			m_oTextGenerationFlag;
        private DXFObject			m_oLastHeightUsed;
        private ArrayList			m_alSubclassMarkers;




        public TextStyle()
        {
            // purpose:	This is the default Class construtor method, it is called when an instant
            //			of TextStyle is created, used to set default values for all local variables
            // preconditions:	none
            // postconds:	initializes all local variables to default values

            m_eType = ETableCollections.Style;
            m_alSubclassMarkers = new ArrayList();

                    // Codes 2, 70, 3, 4, 5 and 330 use EDXFGroupCodes labels, while 40, 41, 50, 71
                    // and 42 use ETextStyleGroupCodes names. Each code matches one FillTable case.
                    m_oName = new DXFObject(2, false, "", "", EDXFGroupCodes.Name.ToString());
                    m_oStandardFlag = new DXFObject(70, false, "", "", EDXFGroupCodes.StandardFlag.ToString());
                    m_oPrimaryFontFile = new DXFObject(3, false, "", "", EDXFGroupCodes.OtherName1.ToString());
                    m_oBigFontFile = new DXFObject(4, false, "", "", EDXFGroupCodes.OtherName2.ToString());
                    m_oEntityHandle = new DXFObject(5, false, "", "", EDXFGroupCodes.EntityHandle.ToString());
                    m_oSoftPointerHandle = new DXFObject(330, false, "", "", EDXFGroupCodes.SoftPointer.ToString());
                    m_oFixedTextHeight = new DXFObject(40, false, "", "", ETextStyleGroupCodes.FixedTextHeight.ToString());
                    m_oWidthFactor = new DXFObject(41, false, "", "", ETextStyleGroupCodes.WidthFactor.ToString());
                    m_oObliqueAngle = new DXFObject(50, false, "", "", ETextStyleGroupCodes.ObliqueAngle.ToString());
                    m_oTextGenerationFlag = new DXFObject(71, false, "", "", ETextStyleGroupCodes.TextGenerationFlag.ToString());
                    m_oLastHeightUsed = new DXFObject(42, false, "", "", ETextStyleGroupCodes.LastHeight.ToString());



        }



        /// <summary>
        /// Read-only; set to Style in the constructor and never changed afterwards.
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
            get { return m_oStandardFlag; }
            set { m_oStandardFlag = value; }
        }

        public DXFObject PrimaryFontFile
        {
            get { return m_oPrimaryFontFile; }
            set { m_oPrimaryFontFile = value; }
        }

        public DXFObject BigFontFile
        {
            get { return m_oBigFontFile; }
            set { m_oBigFontFile = value; }
        }

        public DXFObject EntityHandle
        {
            get { return m_oEntityHandle; }
            set { m_oEntityHandle = value; }
        }

        public DXFObject SoftPointerHandle
        {
            get { return m_oSoftPointerHandle; }
            set { m_oSoftPointerHandle = value; }
        }

        public DXFObject FixedTextHeight
        {
            get { return m_oFixedTextHeight; }
            set { m_oFixedTextHeight = value; }
        }

        public DXFObject WidthFactor
        {
            get { return m_oWidthFactor; }
            set { m_oWidthFactor = value; }
        }

        public DXFObject ObliqueAngle
        {
            get { return m_oObliqueAngle; }
            set { m_oObliqueAngle = value; }
        }

        public DXFObject TextGenerationFlag
        {
            get { return m_oTextGenerationFlag; }
            set { m_oTextGenerationFlag = value; }
        }

        public DXFObject LastHeightUsed
        {
            get { return m_oLastHeightUsed; }
            set { m_oLastHeightUsed = value; }
        }

        /// <summary>
        /// Returns the live list that FillTable appends to. Assigning a different list sends later
        /// code 100 pairs there.
        /// </summary>
        public ArrayList SubclassMarkers
        {
            get { return m_alSubclassMarkers; }
            set { m_alSubclassMarkers = value; }
        }
        /// <summary>
        /// Routes pair.Value to the field tagged with pair.GroupCode and returns true. For any
        /// other code it returns false and changes nothing. Values are assigned as received, with
        /// no parsing or range check. For example, (2, NOTES), (40, 0), (41, 0.8), (40, 2.5) leaves
        /// Name NOTES, WidthFactor 0.8 and FixedTextHeight 2.5, since the second 40 overwrites the
        /// first. A pair (62, 1) returns false.
        /// </summary>
        public bool FillTable(GroupCodeValuePair pair)
        {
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
                    m_oPrimaryFontFile.Value = pair.Value;
                    break;
                case 4:
                    bFlagFoundPair = true;
                    m_oBigFontFile.Value = pair.Value;
                    break;
                case 5:
                    bFlagFoundPair = true;
                    m_oEntityHandle.Value = pair.Value;
                    break;
                case 330:
                    bFlagFoundPair = true;
                    m_oSoftPointerHandle.Value = pair.Value;
                    break;
                case 40:
                    bFlagFoundPair = true;
                    m_oFixedTextHeight.Value = pair.Value;
                    break;
                case 41:
                    bFlagFoundPair = true;
                    m_oWidthFactor.Value = pair.Value;
                    break;
                // Code 50 fills ObliqueAngle here, while in LineType the same code fills
                // RotationValue. What a code sets depends on which record receives the pair.
                case 50:
                    bFlagFoundPair = true;
                    m_oObliqueAngle.Value = pair.Value;
                    break;
                case 71:
                    bFlagFoundPair = true;
                    m_oTextGenerationFlag.Value = pair.Value;
                    break;
                case 42:
                    bFlagFoundPair = true;
                    m_oLastHeightUsed.Value = pair.Value;
                    break;
                // Each code 100 pair is appended as a new DXFObject, so multiple markers are all
                // kept in arrival order.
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
