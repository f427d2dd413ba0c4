/*
 * Holds one registered application table entry. The name, standard flag, entity handle and soft
 * pointer handle are DXFObjects tagged with their group codes, and subclass markers go into a
 * list. The constructor creates all four objects and an empty marker list. FillTable then fills
 * them from group code/value pairs one at a time, returning false for any code this record does
 * not use.
 */
using System;
using System.Collections; 
			
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class RegisteredApplication : ITable
    {
	
        private ETableCollections	m_eType;			// field definitions...
        private DXFObject			m_oName;
        private DXFObject			m_oStandardFlag;
        private DXFObject			m_oEntityHandle;
        private DXFObject			m_oSoftPointerHandle;
        private ArrayList			m_alSubclassMarkers;



        /// <summary>
        /// Type is fixed to Appid. There is no hard pointer field, so FillTable has no case for
        /// code 340.
        /// </summary>
        public RegisteredApplication()
        {
            m_eType = ETableCollections.Appid;
            m_alSubclassMarkers = new ArrayList();

            m_oName = new DXFObject(2, false, "",
                    "", EDXFGroupCodes.Name.ToString());
            m_oStandardFlag = new DXFObject(70, false, "",
                    "", EDXFGroupCodes.StandardFlag.ToString());
            m_oEntityHandle = new DXFObject(5, false, "",
                    "", EDXFGroupCodes.EntityHandle.ToString());
            m_oSoftPointerHandle = new DXFObject(330, false, "",
                    "", EDXFGroupCodes.SoftPointer.ToString());

        }
        public  ETableCollections   Type 
        {
            get { return m_eType; }
        }

        public  DXFObject   Name 
        {
            get { return m_oName; }
            set { m_oName = value; }
        }

        public  DXFObject   StandardFlag 
        {
            get { return m_oStandardFlag; }
            set { m_oStandardFlag = value; }
        }

        public  DXFObject   EntityHandle 
        {
            get { return m_oEntityHandle; }
            set { m_oEntityHandle = value; }
        }

        public  DXFObject    SoftPointerHandle 
        {
            get { return m_oSoftPointerHandle; }
            set { m_oSoftPointerHandle = value; }
        }

        /// <summary>
        /// Returns the same list FillTable appends to. Assigning a new list makes further code 100
        /// pairs go there.
        /// </summary>
        public  ArrayList   SubclassMarkers 
        {
            get { return m_alSubclassMarkers; }
            set { m_alSubclassMarkers = value; }
        }	
	


	
        /// <summary>
        /// Codes 2, 70, 5 and 330 overwrite their field, so the last pair of each code wins. Each
        /// code 100 pair appends a new marker, so several markers accumulate in order. Any other
        /// code, 340 included, changes nothing and returns false.
        /// </summary>
        public bool FillTable(GroupCodeValuePair pair)
        {
            // this is the method for assigning a pair to the correct object in this block or table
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
                case 5:
                    bFlagFoundPair = true;
                    m_oEntityHandle.Value = pair.Value;
                    break;
                case 330:
                    bFlagFoundPair = true;
                    m_oSoftPointerHandle.Value = pair.Value;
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
