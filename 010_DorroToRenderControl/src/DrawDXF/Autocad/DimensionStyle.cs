/*
 * Holds one dimension style table entry: name, standard flag, entity handle, soft and hard pointer
 * handles and any subclass markers. Each value is stored as a DXFObject tagged with a group code.
 * The constructor creates all five DXFObjects and an empty marker list. FillTable then fills them
 * from group code/value pairs one at a time, returning whether the code was recognised.
 */
using System;
using System.Collections; 
			
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class DimensionStyle : ITable
    {
	
        // field definitions...
        private ETableCollections	m_eType;			
        private DXFObject			m_oName;
        private DXFObject			m_oStandardFlag;
        private DXFObject			m_oEntityHandle;
        private DXFObject			m_oSoftPointerHandle;
        private DXFObject			m_oHardPointerHandle;
        private ArrayList			m_alSubclassMarkers;



        /// <summary>
        /// Type is fixed to DimStyle. The entity handle object is tagged with group code 5 here,
        /// while FillTable fills it from pairs with code 105.
        /// </summary>
        public DimensionStyle()
        {
            m_eType = ETableCollections.DimStyle;
            m_alSubclassMarkers = new ArrayList();

            m_oName = new DXFObject(2, false, "",
                "", EDXFGroupCodes.Name.ToString());
            m_oStandardFlag = new DXFObject(70, false, "",
                "", EDXFGroupCodes.StandardFlag.ToString());
            m_oEntityHandle = new DXFObject(5, false, "",
                "", EDXFGroupCodes.EntityHandle.ToString());
            m_oSoftPointerHandle = new DXFObject(330, false, "",
                "", EDXFGroupCodes.SoftPointer.ToString());
            m_oHardPointerHandle = new DXFObject(340, false, "",
                "", EDXFGroupCodes.HardPointer.ToString());
        }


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

        public DXFObject HardPointerHandle
        {
            get { return m_oHardPointerHandle; }
            set { m_oHardPointerHandle = value; }
        }

        /// <summary>
        /// Returns the list FillTable appends to, so callers share it. Assigning a new list sends
        /// later code 100 pairs into that list instead.
        /// </summary>
        public ArrayList SubclassMarkers
        {
            get { return m_alSubclassMarkers; }
            set { m_alSubclassMarkers = value; }
        } 		
	
	
	
        /// <summary>
        /// Routes pair.Value by group code. Codes 2, 70, 105, 330 and 340 overwrite their single
        /// field, so the last pair of each code wins, and 100 appends a new marker object. A pair
        /// with code 5 matches no case here, so it is ignored like any other unmatched code:
        /// nothing changes and the method returns false.
        /// </summary>
        public bool FillTable(GroupCodeValuePair pair)
        {

            bool bFlagFoundPair = false;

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
                // In this class, code 105 rather than 5 is what updates EntityHandle.
                case 105:
                    bFlagFoundPair = true;
                    m_oEntityHandle.Value = pair.Value;
                    break;
                case 330:
                    bFlagFoundPair = true;;
                    m_oSoftPointerHandle.Value = pair.Value;
                    break;
                case 340:
                    bFlagFoundPair = true;
                    m_oHardPointerHandle.Value = pair.Value;
                    break;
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
