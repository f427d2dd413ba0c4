/*
 * Holds one layer table entry as nine single-value DXFObjects plus a list of subclass markers.
 * Each DXFObject is tagged with the group code that fills it. The constructor builds every object,
 * so FillTable can write straight into them. Callers feed the record one group code/value pair at
 * a time through FillTable, which updates the matching field and reports whether the code belongs
 * to a layer. Repeated codes overwrite earlier values, while subclass markers accumulate.
 */
using System;
using System.Collections; 
			
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class Layer: ITable
    {
	
        // field definitions...
        private ETableCollections	m_eType;			
        private DXFObject			m_oName;
        private DXFObject			m_oStandardFlag;
        private DXFObject			m_oColorNumber;
        private DXFObject			m_oLineTypeName;
        private DXFObject			m_oEntityHandle;
        private DXFObject			m_oSoftPointerHandle;
        //# sets the lineweight property
        private DXFObject			m_oLineweight;
        private DXFObject			m_oPlottingFlag;
        private DXFObject			m_oHardPointerID;
        private ArrayList			m_alSubclassMarkers;


        /// <summary>
        /// Type is fixed to Layer and the marker list starts empty. Each code given below matches
        /// one case in FillTable.
        /// </summary>
        public Layer()
        {
            m_eType = ETableCollections.Layer;
            m_alSubclassMarkers = new ArrayList();

            m_oName = new DXFObject(2, false, "", "", EDXFGroupCodes.Name.ToString());	
            m_oStandardFlag = new DXFObject(70, false, "", "", EDXFGroupCodes.StandardFlag.ToString());
            // Code 62 fills the color number. The label passed here is the
            // EDXFGroupCodes.ObjectVisibility member name.
            m_oColorNumber = new DXFObject(62, false, "", "", EDXFGroupCodes.ObjectVisibility.ToString());
            m_oLineTypeName = new DXFObject(6, false, "", "", EDXFGroupCodes.LineTypeName.ToString());
            m_oEntityHandle = new DXFObject(5, false, "", "", EDXFGroupCodes.EntityHandle.ToString());
            m_oSoftPointerHandle = new DXFObject(330, false, "", "", EDXFGroupCodes.SoftPointer.ToString());
            // Lineweight, plotting flag and hard pointer ID take their labels from
            // ELayerGroupCodes instead of EDXFGroupCodes. Their codes 370, 290 and 390 match the
            // FillTable cases.
            m_oLineweight = new DXFObject(370, false, "", "", ELayerGroupCodes.LineWeight.ToString());
            m_oPlottingFlag = new DXFObject(290, false, "", "", ELayerGroupCodes.PlottingFlag.ToString());
            m_oHardPointerID = new DXFObject(390, false, "", "", ELayerGroupCodes.HardPointerID.ToString());
        }
        

        /// <summary>
        /// Read-only; set once in the constructor.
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

        public DXFObject ColorNumber
        {
            get { return m_oColorNumber; }
            set { m_oColorNumber = value; }
        }

        public DXFObject LineTypeName
        {
            get { return m_oLineTypeName; }
            set { m_oLineTypeName = value; }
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

        public DXFObject Lineweight
        {
            get { return m_oLineweight; }
            set { m_oLineweight = value; }
        }

        public DXFObject PlottingFlag
        {
            get { return m_oPlottingFlag; }
            set { m_oPlottingFlag = value; }
        }

        public DXFObject HardPointerID
        {
            get { return m_oHardPointerID; }
            set { m_oHardPointerID = value; }
        }

        /// <summary>
        /// Returns the list that FillTable appends to, so callers see markers added later. A
        /// replacement list set here receives all further code 100 pairs.
        /// </summary>
        public ArrayList SubclassMarkers
        {
            get { return m_alSubclassMarkers; }
            set { m_alSubclassMarkers = value; }
        }



	
        /// <summary>
        /// Updates at most one field per call. The value is assigned directly, with no conversion
        /// or range check. For example, feeding (2, WALLS) then (62, 1) leaves Name.Value WALLS and
        /// ColorNumber.Value 1, with both calls returning true. A later (62, 5) replaces the 1, and
        /// a pair with code 40 returns false and changes nothing.
        /// </summary>
        public bool FillTable(GroupCodeValuePair pair)
        {
            // purpose:	Assigns the proper value to the this Layer Table Record instance objects,
            //			based on the group code passed in
            // preconditions:	this method is passed the group code and the value
            // postconds:	returns false if no matches where found

            // first initialize local variables to function...
            bool bFlagFoundPair = false;
	        //   ' Step through the possible paramcodes assigning the correct objects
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
                case 62:
                    bFlagFoundPair = true;
                    m_oColorNumber.Value = pair.Value;
                    break;
                case 6:
                    bFlagFoundPair = true;
                    m_oLineTypeName.Value = pair.Value;
                    break;
                case 5:
                    bFlagFoundPair = true;
                    m_oEntityHandle.Value = pair.Value;
                    break;
                case 330:
                    bFlagFoundPair = true;
                    m_oSoftPointerHandle.Value = pair.Value;
                    break;
                case 370:
                    bFlagFoundPair = true;
                    m_oLineweight.Value = pair.Value;
                    break;
                case 290:
                    bFlagFoundPair = true;
                    m_oPlottingFlag.Value = pair.Value;
                    break;
                case 390:
                    bFlagFoundPair = true;
                    m_oHardPointerID.Value = pair.Value;
                    break;
                // Code 100 is the only case that adds rather than overwrites. Each pair becomes a
                // fresh DXFObject with code 100 appended to the marker list, so repeated markers
                // all stay, in arrival order.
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
