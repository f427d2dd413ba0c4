/*
 * Holds one block record table entry read from a DXF group code stream: a name, an entity handle,
 * soft and hard pointer handles, and a growing list of subclass markers. Each value is wrapped in
 * a DXFObject tagged with the group code that fills it. The constructor builds every DXFObject up
 * front, so FillTable can assign Value directly. Callers pass group code/value pairs one at a time
 * to FillTable, which routes each pair to its field and reports whether this record uses the code.
 */
using System;
using System.Collections; 

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class BlockRecord : ITable
    {

        // field definitions...
        private ETableCollections	m_eType;			
        private DXFObject			m_oName;
        private DXFObject			m_oEntityHandle;
        private DXFObject			m_oSoftPointerHandle;
        private DXFObject			m_oHardPointerHandle;
        private ArrayList			m_alSubclassMarkers;



        /// <summary>
        /// Type is fixed to Block_Record and has no setter, so it cannot change after construction.
        /// The four DXFObjects carry group codes 2, 5, 330 and 340, matching the cases in
        /// FillTable, and are labelled with the EDXFGroupCodes member names.
        /// </summary>
        public BlockRecord()
        {
            m_eType = ETableCollections.Block_Record;
            m_alSubclassMarkers = new ArrayList();

            // initialize the new DXFObject(s) for the block
            m_oName = new DXFObject(2, false, "", "", EDXFGroupCodes.Name.ToString());
            m_oEntityHandle = new DXFObject(5, false, "", "", EDXFGroupCodes.EntityHandle.ToString());
            m_oSoftPointerHandle = new DXFObject(330, false, "", "", EDXFGroupCodes.SoftPointer.ToString());
            m_oHardPointerHandle = new DXFObject(340, false, "", "", EDXFGroupCodes.HardPointer.ToString());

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
        /// Returns the same list that FillTable appends to, so callers share it. Assigning a new
        /// list makes later code 100 pairs go into that list instead.
        /// </summary>
        public ArrayList SubclassMarkers
        {
            get { return m_alSubclassMarkers; }
            set { m_alSubclassMarkers = value; }
        }

        /// <summary>
        /// Sets Value on the field whose code matches pair.GroupCode and returns true. Any other
        /// code leaves the record untouched and returns false. Codes 2, 5, 330 and 340 overwrite,
        /// so if code 5 arrives twice the second value wins. Each code 100 pair appends a new
        /// marker, so pairs (100, A) then (100, B) yield two entries in that order.
        /// </summary>
        public bool FillTable( GroupCodeValuePair pair)
        {
            bool bFlagFoundPair = false;

            switch (pair.GroupCode)
            {
                case 2:
                    bFlagFoundPair = true;
                    m_oName.Value = pair.Value;
                    break;
                case 5:
                    bFlagFoundPair = true;
                    m_oEntityHandle.Value = pair.Value;
                    break;
                case 330:
                    bFlagFoundPair = true;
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
